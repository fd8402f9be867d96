Imports System.Data.Odbc
Imports System.Windows.Forms
Imports ObsaTix
Imports ST = ObsaTix.ADOTools.en_DataServerTypes

''' <summary>Les outils d'ObsaTix par son propre code : base de société SQLite (chaîne SQL Server) et MariaDB (ODBC).</summary>
Public Class ObsaTixToolsTests
    ''' <summary>
    ''' Name of the MariaDB database that OdbcCnx opens; the catalogue and schema checks pass it as
    ''' the database argument.
    ''' </summary>
    Private Const DB As String = "obsatix"

    Private Shared Function Maria() As ADODB.Connection
        ' Opens an ADO connection from the same ODBC string, so ADO and ADO.NET helpers work on
        ' the same MariaDB database.
        Return ADOTools.CreateADOCnx(OdbcCnx)
    End Function

    Private Shared Function OdbcOuverte() As OdbcConnection
        ' CreateADONETCnx takes the connection type and the string, and its result is cast back to
        ' OdbcConnection; callers dispose it with Using.
        Return CType(ADONETTools.CreateADONETCnx(GetType(OdbcConnection), OdbcCnx), OdbcConnection)
    End Function

    Private Shared Function Script(ParamArray pLignes() As String) As String
        ' SqlExecuteScript reads its statements from a file path, so the lines are written to a
        ' temporary file whose path is returned; the file is not deleted.
        Dim f As String = Path.GetTempFileName()
        File.WriteAllLines(f, pLignes)
        Return f
    End Function

    ''' <summary>Table T_x, vue V_x, procédure P_x (sans paramètre), fonction F_x et trigger TR_x.</summary>
    Private Shared Sub CreeObjetsMySQL(cn As ADODB.Connection, s As String)
        ' Each object is dropped before being recreated so reruns start from a known state; the
        ' view and trigger are created after the table they depend on, and the trigger needs no
        ' DROP since dropping its table removes it in MariaDB.
        For Each req In {"DROP TABLE IF EXISTS T_{0}", "DROP VIEW IF EXISTS V_{0}", "DROP PROCEDURE IF EXISTS P_{0}", "DROP FUNCTION IF EXISTS F_{0}",
                         "CREATE TABLE T_{0} (Code VARCHAR(20) NOT NULL, Note LONGTEXT NULL)", "CREATE VIEW V_{0} AS SELECT Code FROM T_{0}",
                         "CREATE PROCEDURE P_{0}() SELECT 1", "CREATE FUNCTION F_{0}(a INT) RETURNS INT DETERMINISTIC RETURN a + 1",
                         "CREATE TRIGGER TR_{0} BEFORE INSERT ON T_{0} FOR EACH ROW SET NEW.Code = UPPER(NEW.Code)"}
            ' The suffix fills {0}: CATALOGUE gives T_CATALOGUE, V_CATALOGUE, P_CATALOGUE,
            ' F_CATALOGUE and TR_CATALOGUE.
            cn.Execute(String.Format(req, s))
        Next
    End Sub

    <Fact>
    Public Sub CreateADOCnx_OuvreLaBaseDeSocieteParSesParametres()
        ' Prepares the company database OBSATIX_CNX that the parameter-based calls below open.
        NewCompanyCnx("OBSATIX_CNX")
        ' The arguments are server, server type, user, password, trusted flag and database; with
        ' the flag False the user and password appear, and the 2012 type selects SQLNCLI11.
        Assert.Equal("Provider=SQLNCLI11;Data Source=.;User ID=sa;Password=mdp;Initial Catalog=OBSATIX_CNX",
                     ADOTools.BuildConnectionString(".", ST.MSSQL2012, "sa", "mdp", False, "OBSATIX_CNX"))
        Dim cn As ADODB.Connection = ADOTools.CreateADOCnx(".", ST.MSSQL2012, "sa", "mdp", False, "OBSATIX_CNX")
        ' The connection is usable for DDL and DML straight after CreateADOCnx, with no extra open
        ' step.
        cn.Execute("CREATE TABLE OADM (CompnyName VARCHAR(100))")
        cn.Execute("INSERT INTO OADM VALUES ('Société ''A''')")
        Assert.Equal("Société 'A'", ADOTools.GetSelect(cn, "SELECT CompnyName FROM OADM"))
        ' A database name that was never prepared must make CreateADOCnx throw instead of
        ' returning a connection.
        Assert.ThrowsAny(Of Exception)(Function() ADOTools.CreateADOCnx(".", ST.MSSQL2012, "sa", "mdp", False, "OBSATIX_ABSENTE"))
    End Sub

    <Fact>
    Public Sub CreateADONETCnx_OuvreMariaDBParOdbc()
        Using cn = OdbcOuverte()
            Assert.Equal(ConnectionState.Open, cn.State)
            ' GetSelect returns the single value of the first row, compared here with the database
            ' name.
            Assert.Equal(DB, ADONETTools.GetSelect(cn, "SELECT DATABASE()"))
        End Using
        ' A SqlConnection string has no Provider or Driver part, only server, credentials and
        ' catalogue.
        Assert.Equal("Data Source=srv;User ID=u;Password=p;Initial Catalog=SBO",
                     ADONETTools.GetConnectionStringFromParameters(GetType(SqlClient.SqlConnection), "srv", "u", "p", False, "SBO"))
        ' For ODBC with server type MSSQL2008 the driver is Native Client 10.0; only the start of
        ' the string is compared.
        Assert.StartsWith("Driver={SQL Server Native Client 10.0};Server=srv;Database=SBO;Uid=u;Pwd=p;",
                          ADONETTools.GetConnectionStringFromParameters(GetType(OdbcConnection), "srv", "u", "p", False, "SBO", ADONETTools.en_DataServerTypes.MSSQL2008))
        ' With no database the Database part is omitted, with no server type Native Client 11.0 is
        ' used, and the MARS options are appended.
        Assert.Equal("Driver={SQL Server Native Client 11.0};Server=srv;Uid=u;Pwd=p;MARS_Connection=YES;MultipleActiveResultSets=True;",
                     ADONETTools.GetConnectionStringFromParameters(GetType(OdbcConnection), "srv", "u", "p", False))
    End Sub

    <Fact>
    Public Sub ScriptRequetesCsvEtBlob_SurLaBaseDeSociete()
        ' Here NewCompanyCnx returns the connection string, which is handed directly to
        ' CreateADOCnx.
        Dim cn As ADODB.Connection = ADOTools.CreateADOCnx(NewCompanyCnx("OBSATIX_SCRIPT"))
        ' Batches are split on lines reading go in any case and with surrounding spaces, as " GO "
        ' shows; the three statements run in order, so the table exists before the inserts.
        ADOTools.SqlExecuteScript(cn, Script("CREATE TABLE OITM (ItemCode VARCHAR(20), ItemName VARCHAR(100), Prix DECIMAL(10,2), Photo BLOB)", "go",
                                             "INSERT INTO OITM VALUES ('A1', 'Vis ""6 pans""', 1.5, x'89504E47')", " GO ", "INSERT INTO OITM VALUES ('B2', 'Écrou', 0.25, NULL)"))
        ' QueryToDataTable is called here with the query first and the connection second; at 334
        ' the connection comes first, so both argument orders are in use.
        Dim dt As DataTable = ADOTools.QueryToDataTable("SELECT ItemCode, Prix FROM OITM ORDER BY ItemCode", cn, "OITM")
        Assert.Equal({"A1", "B2"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ItemCode"))).ToArray())
        Assert.Equal(0.25, CDbl(dt.Rows(1)("Prix")))
        ' GetSelectToCollection gathers the first column of every row, two here.
        Assert.Equal(2, ADOTools.GetSelectToCollection(cn, "SELECT ItemCode FROM OITM").Count)
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT * FROM OITM WHERE ItemCode = 'A1'", cn)
        ' Field names match without regard to case (PRIX finds Prix), and an unknown field gives
        ' an empty string rather than an error.
        Assert.Equal(1.5, ADOTools.FGetVal(rs, "PRIX"))
        Assert.Equal("", ADOTools.FGetStr(rs, "Absent"))

        Dim dir As String = Path.Combine(Path.GetTempPath(), "b1apl-tests")
        ' The third argument is left to its default; the folder and the output path are given, and
        ' the path of the written file is returned.
        Dim csv As String = ADOTools.ReqToCSV(cn, "SELECT ItemCode, ItemName FROM OITM ORDER BY ItemCode", , dir, Path.Combine(dir, "articles.csv"), Text.Encoding.UTF8)
        ' Every header and value is wrapped in double quotes and joined by ';', and inner quotes
        ' are doubled, so Vis "6 pans" is written as "Vis ""6 pans""".
        Assert.Equal({"""ItemCode"";""ItemName""", """A1"";""Vis """"6 pans""""""", """B2"";""Écrou"""}, File.ReadAllLines(csv))
        ' A query that returns no rows makes ReqToCSV throw instead of writing an empty file.
        Assert.Throws(Of Exception)(Function() ADOTools.ReqToCSV(cn, "SELECT * FROM OITM WHERE 1=0", , dir, csv))

        Dim blob As String = Path.Combine(dir, "photo.png")
        ' The blob of the single selected row is written byte for byte to the target file,
        ' compared below.
        ADOTools.SqlBlob2File(cn, "SELECT Photo FROM OITM WHERE ItemCode = 'A1'", blob)
        Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, File.ReadAllBytes(blob))

        ' The server time read through MariaDB must fall within five minutes of the local clock,
        ' leaving room for clock drift.
        Assert.InRange(ADOTools.GetServerDateTime(Maria(), ST.MySQL), Now.AddMinutes(-5), Now.AddMinutes(5))
    End Sub

    <Fact>
    Public Sub AdoNetEtRecordsetOdbc_SurMariaDB()
        Using cn = OdbcOuverte()
            ' The table is dropped and rebuilt on each run so the sums and counts below start from
            ' the two inserted rows.
            ADONETTools.SqlExecuteScript(cn, Script("DROP TABLE IF EXISTS T_ADONET", "GO", "CREATE TABLE T_ADONET (Code VARCHAR(10), Qte INT)", "GO", "INSERT INTO T_ADONET VALUES ('A', 3), ('B', 5)"))
            ' GetSelect returns text even for a numeric aggregate: 3 + 5 gives "8".
            Assert.Equal("8", ADONETTools.GetSelect(cn, "SELECT SUM(Qte) FROM T_ADONET"))
            Assert.True(ADONETTools.Exists(cn, "SELECT 1 FROM T_ADONET WHERE Code = 'B'"))
            Assert.Equal(2, ADONETTools.QueryToDataTable(cn, "SELECT * FROM T_ADONET", "T_ADONET").Rows.Count)

            Dim rs As New ADONET_ODBCRecordset
            rs.Open("SELECT Code, Qte FROM T_ADONET ORDER BY Code", cn)
            ' RecordCount is a Long and is already known right after Open, before any move.
            Assert.Equal(2L, rs.RecordCount)
            ' A field's Type is reported as a text name; field 1 is Qte, declared INT.
            Assert.Equal("integer", rs.Fields(1).Type)
            Dim lu As String = ""
            Do While Not rs.EOF
                ' A field can be reached by name through the default indexer or by position
                ' through Fields; both give Value.
                lu &= rs("Code").Value & rs.Fields(1).Value
                rs.MoveNext()
            Loop
            Assert.Equal("A3B5", lu)
            ' The loop leaves the cursor at EOF; after the rewind the conversion yields both rows.
            rs.MoveFirst()
            Assert.Equal(2, ADONETTools.RecordSetToDataTable(rs).Rows.Count)
            rs.Close()
            ' Schema rows follow column order, so row 1 describes the second column, Qte.
            Assert.Equal("Qte", ADONETTools.GetSchemaTableFromQuery(cn, "SELECT * FROM T_ADONET").Rows(1)("ColumnName"))
        End Using
    End Sub

    <Fact>
    Public Sub BackgroundExecuteOdbc_SurMariaDB()
        Using cn = OdbcOuverte()
            ADONETTools.SqlExecute(cn, "DROP TABLE IF EXISTS BGX_TABLE")
            ADONETTools.SqlExecute(cn, "CREATE TABLE BGX_TABLE (Code VARCHAR(10))")
            ' Background_Execute gives no return value; its outcome is read from the shared
            ' Background_Execute_Return, and on failure the message from LastErrorString, right
            ' after each call.
            ADONETTools.Background_Execute(cn, "INSERT INTO BGX_TABLE VALUES ('A')")
            Assert.Equal(ADONETTools.enBackground_Execute_Return.Ok, ADONETTools.Background_Execute_Return)
            Assert.Equal("A", ADONETTools.GetSelect(cn, "SELECT Code FROM BGX_TABLE"))
            ' An insert into a missing table must give Failed and leave the table name in the
            ' error text.
            ADONETTools.Background_Execute(cn, "INSERT INTO BGX_ABSENTE VALUES ('A')")
            Assert.Equal(ADONETTools.enBackground_Execute_Return.Failed, ADONETTools.Background_Execute_Return)
            Assert.Contains("BGX_ABSENTE", ADONETTools.LastErrorString)
        End Using
    End Sub

    <Fact>
    Public Sub CatalogueMySQL_SurMariaDB()
        Dim cn As ADODB.Connection = Maria()
        CreeObjetsMySQL(cn, "CATALOGUE")
        ' The database list and the existence checks all take the database name and the MySQL
        ' server type.
        Assert.Contains(DB, ADOTools.GetDataBasesList(cn, ST.MySQL))
        Assert.True(ADOTools.DataBaseExists(cn, DB, ST.MySQL))
        Assert.True(ADOTools.TableExists(cn, DB, "T_CATALOGUE", ST.MySQL))
        Assert.False(ADOTools.TableExists(cn, DB, "T_ABSENTE", ST.MySQL))
        Assert.True(ADOTools.ColumnExists(cn, DB, "T_CATALOGUE", "Note", ST.MySQL))
        Assert.False(ADOTools.ColumnIsNullable(cn, DB, "T_CATALOGUE", "Code", ST.MySQL))
        Assert.True(ADOTools.ColumnIsNullable(cn, DB, "T_CATALOGUE", "Note", ST.MySQL))
        ' VARCHAR(20) reports 20, while the LONGTEXT column reports Integer.MaxValue.
        Assert.Equal(20, ADOTools.ColumnSize(cn, DB, "T_CATALOGUE", "Code", ST.MySQL))
        Assert.Equal(Integer.MaxValue, ADOTools.ColumnSize(cn, DB, "T_CATALOGUE", "Note", ST.MySQL))
        Assert.True(ADOTools.ProcedureExists(cn, DB, "P_CATALOGUE", ST.MySQL))
        Assert.True(ADOTools.FunctionExists(cn, DB, "F_CATALOGUE", ST.MySQL))
        ' FunctionExists must not match a procedure that carries the same name.
        Assert.False(ADOTools.FunctionExists(cn, DB, "P_CATALOGUE", ST.MySQL))
        Assert.True(ADOTools.ViewExists(cn, DB, "V_CATALOGUE", ST.MySQL))
        Assert.True(ADOTools.TriggerExists(cn, DB, "TR_CATALOGUE", ST.MySQL))
        Using o = OdbcOuverte()
            Dim my = ADONETTools.en_DataServerTypes.MySQL
            ' The ADO.NET checks, on the ODBC connection, must find the same objects as the ADO
            ' ones.
            Assert.True(ADONETTools.TableExists(o, DB, "T_CATALOGUE", my))
            Assert.True(ADONETTools.ProcedureExists(o, DB, "P_CATALOGUE", my))
            Assert.True(ADONETTools.FunctionExists(o, DB, "F_CATALOGUE", my))
            Assert.True(ADONETTools.ViewExists(o, DB, "V_CATALOGUE", my))
            ' With ANSI_QUOTES MariaDB reads double-quoted text as an identifier, so the quoted
            ' names passed to the one-argument TableExists are table names rather than strings.
            ADONETTools.SqlExecute(o, "SET SESSION sql_mode = CONCAT(@@sql_mode, ',ANSI_QUOTES')")
            Assert.True(ADONETTools.TableExists(o, """T_CATALOGUE"""))
            Assert.False(ADONETTools.TableExists(o, """T_ABSENTE"""))
        End Using
    End Sub

    <Fact>
    Public Sub ChangementsDeSchema_MariaDBEtBaseDeSociete()
        Dim cn As ADODB.Connection = Maria()
        CreeObjetsMySQL(cn, "SCHEMA")
        ' The current database is set before the column changes, which are then run against it.
        ADOTools.SetCurrentDataBase(cn, DB, ST.MySQL)
        ' AddColumn and ModifyColumn take the column's full definition, type and nullability, as
        ' text after its name.
        ADOTools.AddColumn(cn, DB, "T_SCHEMA", "Prix", "DECIMAL(10,2) NULL", ST.MySQL)
        ADOTools.ModifyColumn(cn, DB, "T_SCHEMA", "Code", "VARCHAR(40) NULL", ST.MySQL)
        Assert.True(ADOTools.ColumnExists(cn, DB, "T_SCHEMA", "Prix", ST.MySQL))
        ' Changing Code to VARCHAR(40) NULL alters both its size (20 to 40) and its nullability,
        ' as the next two checks show.
        Assert.Equal(40, ADOTools.ColumnSize(cn, DB, "T_SCHEMA", "Code", ST.MySQL))
        Assert.True(ADOTools.ColumnIsNullable(cn, DB, "T_SCHEMA", "Code", ST.MySQL))
        ADOTools.DropTrigger(cn, DB, "TR_SCHEMA", ST.MySQL)
        ADOTools.DropView(cn, DB, "V_SCHEMA", ST.MySQL)
        ADOTools.DropProcedure(cn, DB, "P_SCHEMA", ST.MySQL)
        ADOTools.DropFunction(cn, DB, "F_SCHEMA", ST.MySQL)
        ' One OrElse chain: any object still present after the drops makes the assertion fail.
        Assert.False(ADOTools.TriggerExists(cn, DB, "TR_SCHEMA", ST.MySQL) OrElse ADOTools.ViewExists(cn, DB, "V_SCHEMA", ST.MySQL) OrElse
                     ADOTools.ProcedureExists(cn, DB, "P_SCHEMA", ST.MySQL) OrElse ADOTools.FunctionExists(cn, DB, "F_SCHEMA", ST.MySQL))

        ' Base de société : table créée depuis un DataTable, champ recodé par table de correspondance, index
        Dim cs As String = NewCompanyCnx("OBSATIX_SCHEMA"), s As ADODB.Connection = ADOTools.CreateADOCnx(cs)
        Dim dt As New DataTable("T_ZONES")
        ' These column settings are the input of BuildCreateTableSQLFromDataTable; the insert
        ' below still gives the ids explicitly.
        dt.Columns.Add("Id", GetType(Integer)).AutoIncrement = True
        dt.Columns("Id").AllowDBNull = False
        dt.Columns.Add("Pays", GetType(String)).MaxLength = 2
        s.Execute(ADOTools.BuildCreateTableSQLFromDataTable(dt))
        s.Execute("INSERT INTO T_ZONES VALUES (1, 'FR'), (2, 'DE'), (3, 'FR')")
        s.Execute("CREATE TABLE RECO (Source VARCHAR(10), Destination VARCHAR(10))")
        s.Execute("INSERT INTO RECO VALUES ('FR', 'France'), ('DE', 'Allemagne')")
        ' Each Pays value is replaced by the Destination whose Source matches it: FR gives France
        ' and DE gives Allemagne, for rows 1 to 3.
        Assert.True(ADOTools.RecodeChamp(s, "T_ZONES", "Pays", ADOTools.CreateADOCnx(cs), "RECO"))
        Assert.Equal("France,Allemagne,France", String.Join(",", ADOTools.GetSelectToCollection(s, "SELECT Pays FROM T_ZONES ORDER BY Id").Cast(Of Object)))
        Assert.True(ADOTools.TableExists(s, "T_ZONES"))
        ' The company database is queried with an empty database name and the ACCESS type; no
        ' MG2StmpPays column remains once the recoding is done.
        Assert.True(ADOTools.ColumnExists(s, "", "T_ZONES", "Pays", ST.ACCESS))
        Assert.False(ADOTools.ColumnExists(s, "", "T_ZONES", "MG2StmpPays", ST.ACCESS))
        ' The indexed column is passed in square brackets; the index is then looked up in
        ' sqlite_master, which lists the database's indexes.
        Assert.True(ADOTools.AddIndex_Access(s, "T_ZONES", "IX_PAYS", "[Pays]"))
        ' COUNT comes back as a Long, hence the 1L.
        Assert.Equal(1L, ADOTools.GetSelect(s, "SELECT COUNT(*) FROM sqlite_master WHERE type = 'index' AND name = 'IX_PAYS'"))
    End Sub

    <Fact>
    Public Sub CopyTableEtSynchroQuerying_EntreDeuxBasesDeSociete()
        Dim src As ADODB.Connection = ADOTools.CreateADOCnx(NewCompanyCnx("OBSATIX_SRC")), dst As ADODB.Connection = ADOTools.CreateADOCnx(NewCompanyCnx("OBSATIX_DST"))
        src.Execute("CREATE TABLE OPLN (ListNum INTEGER, ListName VARCHAR(32), Factor REAL, ValidFor DATETIME, Remarque VARCHAR(50))")
        src.Execute("INSERT INTO OPLN VALUES (1, 'Prix d''achat', 1.5, '2020-12-31 08:30:00', NULL), (2, 'Public', 2, NULL, 'x')")
        dst.Execute("CREATE TABLE OPLN (Ancienne INTEGER)")
        ' The destination already has an OPLN table with one other column; afterwards it has the
        ' five source columns, so the copy replaces the table's definition. Mono-thread mode is
        ' forced.
        Assert.True(ADOTools.CopyTable(src, dst, "OPLN", "*", "SQL", pForceMonoThread:=True), ADOTools.LastErrorString)
        Dim dt As DataTable = ADOTools.QueryToDataTable(dst, "SELECT * FROM OPLN ORDER BY ListNum")
        Assert.Equal("ListNum,ListName,Factor,ValidFor,Remarque", String.Join(",", dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        ' The doubled quote arrives as one apostrophe, 1.5 is compared in invariant culture, the
        ' date to the minute, and the NULL Remarque of row 1 is expected as an empty string.
        Assert.Equal({"1", "Prix d'achat", "1.5", "2020-12-31 08:30", ""}, {dt.Rows(0)(0).ToString, dt.Rows(0)(1), CDbl(dt.Rows(0)(2)).ToString(Globalization.CultureInfo.InvariantCulture), CDate(dt.Rows(0)(3)).ToString("yyyy-MM-dd HH:mm"), dt.Rows(0)(4)})
        ' The NULL date of row 2, unlike the NULL text, stays DBNull after the copy.
        Assert.True(IsDBNull(dt.Rows(1)("ValidFor")))

        ' SynchroQuerying wraps the destination connection; the rolled back DELETE must leave both
        ' rows, and the committed UPDATE must remain.
        Dim sq As New ADOTools.SynchroQuerying(dst)
        sq.BeginTrans() : sq.ExecuteQuery("DELETE FROM OPLN") : sq.RollbackTrans()
        sq.BeginTrans() : sq.ExecuteQuery("UPDATE OPLN SET Factor = 3 WHERE ListNum = 2") : sq.CommitTrans()
        ' Factors end as 1.5 and 3, so SUM - 1.5 gives 3; had the DELETE survived, SUM over no
        ' rows would give NULL.
        Assert.Equal(3.0, CDbl(ADOTools.GetSelect(dst, "SELECT SUM(Factor) - 1.5 FROM OPLN")))
    End Sub

    <Fact>
    Public Sub DataTableToDBEtDataTableToSQL_EcriventLesLignes()
        Dim cn As ADODB.Connection = ADOTools.CreateADOCnx(NewCompanyCnx("OBSATIX_DATATABLE"))
        ' The primary key is ItemCode plus PriceList, the same two fields given as the key list
        ' below.
        cn.Execute("CREATE TABLE ITM1 (ItemCode VARCHAR(20), PriceList INTEGER, Price REAL, MajLe DATETIME, PRIMARY KEY (ItemCode, PriceList))")
        cn.Execute("INSERT INTO ITM1 VALUES ('A1', 1, 10, NULL)")
        Dim dt As New DataTable("ITM1")
        dt.Columns.Add("ItemCode", GetType(String)) : dt.Columns.Add("PriceList", GetType(Integer))
        dt.Columns.Add("Price", GetType(Double)) : dt.Columns.Add("MajLe", GetType(Date))
        ' A1/1 already exists and must be updated through the key, while B'2 is new and carries an
        ' apostrophe that has to be escaped on insert.
        dt.Rows.Add("A1", 1, 12.5, New Date(2024, 3, 1, 14, 5, 0))
        dt.Rows.Add("B'2", 1, 7, New Date(2024, 3, 2))
        ' The key list is comma separated; with pUseUpdate the existing key is updated rather than
        ' inserted twice, all inside one transaction.
        ADOTools.DataTableToDB(dt, cn, pKeyFieldForDeleteByRowOrUpdate:="ItemCode,PriceList", pUseTransaction:=True, pUseUpdate:=True)
        Dim res As DataTable = ADOTools.QueryToDataTable(cn, "SELECT ItemCode, Price, MajLe FROM ITM1 ORDER BY ItemCode")
        ' Expected: A1 at 12.5 with its time 14:05 kept, and B'2 at 7 with its date at midnight.
        Assert.Equal("A1 12.5 2024-03-01 14:05|B'2 7 2024-03-02 00:00", String.Join("|", res.Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & CDbl(r(1)).ToString(Globalization.CultureInfo.InvariantCulture) & " " & CDate(r(2)).ToString("yyyy-MM-dd HH:mm"))))

        dt.Rows(0)("Price") = 15 : dt.Rows.Add("C3", 2, 1, New Date(2025, 1, 31))
        ' DataTableToSQL returns a sequence of statements, run one by one here; the key list is
        ' the fifth argument and both quote arguments are double quotes.
        For Each req In ADOTools.DataTableToSQL(dt, , , , "ItemCode,PriceList", """", """", True)
            cn.Execute(req)
        Next
        ' Three rows: A1 changed, B'2 kept and C3 added, with no duplicate for A1.
        Assert.Equal(3L, ADOTools.GetSelect(cn, "SELECT COUNT(*) FROM ITM1"))
        Assert.Equal(15.0, CDbl(ADOTools.GetSelect(cn, "SELECT Price FROM ITM1 WHERE ItemCode = 'A1'")))
        ' The date of C3 is stored as yyyyMMdd text with no time part, so 31 January 2025 reads
        ' 20250131.
        Assert.Equal("20250131", ADOTools.GetSelect(cn, "SELECT CAST(MajLe AS TEXT) FROM ITM1 WHERE ItemCode = 'C3'"))

        ' A run stopped on request ends its transaction, so the next run can open its own.
        Assert.True(ADOTools.DataTableToDB_AskToStop())
        ' The stop is asked before the run starts; the run then reports Ok through
        ' DataTableToDB_ResultOfStopRequest.
        ADOTools.DataTableToDB(dt, cn, pKeyFieldForDeleteByRowOrUpdate:="ItemCode,PriceList", pUseTransaction:=True, pUseUpdate:=True)
        Assert.Equal("Ok", ADOTools.DataTableToDB_ResultOfStopRequest)
        dt.Rows(0)("Price") = 20
        ADOTools.DataTableToDB(dt, cn, pKeyFieldForDeleteByRowOrUpdate:="ItemCode,PriceList", pUseTransaction:=True, pUseUpdate:=True)
        ' Price 20 shows that this run's transaction committed after the stopped run.
        Assert.Equal(20.0, CDbl(ADOTools.GetSelect(cn, "SELECT Price FROM ITM1 WHERE ItemCode = 'A1'")))
    End Sub

    <Fact>
    Public Sub DataSetToDB_AvanceLaBarreGlobaleParTable()
        Dim cn As ADODB.Connection = ADOTools.CreateADOCnx(NewCompanyCnx("OBSATIX_DATASET"))
        Dim ds As New DataSet
        For Each nom In {"OWHS", "OCRD"}
            ' Each name gets both a table in the database and a DataTable of the same name with
            ' one row, A.
            cn.Execute("CREATE TABLE " & nom & " (Code VARCHAR(10))")
            ds.Tables.Add(nom).Columns.Add("Code", GetType(String))
            ds.Tables(nom).Rows.Add("A")
        Next
        Using globale As New ProgressBar, etape As New ProgressBar
            ' The two bars are passed for overall progress and per-table progress; the False
            ' argument is left positional.
            ADOTools.DataSetToDB(ds, cn, False, globale, etape)
            ' With two tables the overall bar steps once per table, so Value and Maximum both end
            ' at 2.
            Assert.Equal("2/2", globale.Value & "/" & globale.Maximum)
        End Using
        ' OCRD, the last table written, holds its single row.
        Assert.Equal(1L, ADOTools.GetSelect(cn, "SELECT COUNT(*) FROM OCRD"))
    End Sub

    <Fact>
    Public Sub CopyTableOdbc_SurMariaDB()
        Using cn = OdbcOuverte()
            ' ANSI_QUOTES lets the double-quote delimiters passed to CopyTable act as identifier
            ' quotes in MariaDB.
            For Each req In {"SET SESSION sql_mode = CONCAT(@@sql_mode, ',ANSI_QUOTES')", "DROP TABLE IF EXISTS T_COPIE_SRC", "DROP TABLE IF EXISTS T_COPIE_DST",
                             "CREATE TABLE T_COPIE_SRC (Code VARCHAR(20), Qte INT, Prix DECIMAL(10,2), Le DATE, Note VARCHAR(10))",
                             "INSERT INTO T_COPIE_SRC VALUES ('l''été', 2, 12.5, '2020-12-31', NULL)", "CREATE TABLE T_COPIE_DST (Ancienne INT)"}
                ADONETTools.SqlExecute(cn, req)
            Next
            ' The same connection serves as source and destination; the last four arguments are
            ' double-quote delimiters, and on failure LastErrorString becomes the assertion
            ' message.
            Assert.True(ADONETTools.CopyTable(cn, cn, "T_COPIE_SRC", "T_COPIE_DST", "SQL", Nothing, "", False, Nothing, False, False, False, """", """", """", """"), ADONETTools.LastErrorString)
            Dim r As DataRow = ADONETTools.QueryToDataTable(cn, "SELECT * FROM T_COPIE_DST").Rows(0)
            ' The doubled apostrophe arrives as one, DECIMAL(10,2) keeps two decimals (12.5 gives
            ' 12.50), the DATE comes back intact and the NULL Note as an empty string.
            Assert.Equal({"l'été", "2", "12.50", "2020-12-31", ""}, {r("Code"), r("Qte").ToString, CDec(r("Prix")).ToString(Globalization.CultureInfo.InvariantCulture), CDate(r("Le")).ToString("yyyy-MM-dd"), r("Note")})
        End Using
    End Sub

    <Fact>
    Public Sub InstructionsPreparees_AdoEtOdbc()
        Dim cn As ADODB.Connection = ADOTools.CreateADOCnx(NewCompanyCnx("OBSATIX_PREPA"))
        cn.Execute("CREATE TABLE OCRD (CardCode VARCHAR(15), Solde REAL)")
        ' A statement is registered under a name with ? placeholders on a given connection and
        ' reused for several executions; parameters are set by zero-based position.
        Dim ins = ADOTools.Statement.Add("PREPA_INS", "INSERT INTO OCRD VALUES (?, ?)", cn)
        ins.SetParams(0, "C001") : ins.SetParams(1, 0) : ins.ExecuteNonQuery()
        ins.SetParams(0, "C002") : ins.SetParams(1, 150.5) : ins.ExecuteNonQuery()
        Dim sel = ADOTools.Statement.Add("PREPA_SEL", "SELECT Solde FROM OCRD WHERE CardCode = ?", cn)
        sel.SetParams(0, "C002")
        ' The statement is fetched back by its name, so the name links Add to this later call;
        ' ExecuteQuery returns a recordset whose first field is read.
        Assert.Equal(150.5, CDbl(ADOTools.Statement.PreparedStatement("PREPA_SEL").ExecuteQuery().Fields(0).Value))
        ' A zero Solde is stored as the number 0, not as NULL.
        Assert.Equal(0.0, CDbl(ADOTools.GetSelect(cn, "SELECT Solde FROM OCRD WHERE CardCode = 'C001'")))
        ' Statements are removed by name; Exists then reports False for a removed one.
        ADOTools.Statement.remove("PREPA_INS") : ADOTools.Statement.remove("PREPA_SEL")
        Assert.False(ADOTools.Statement.Exists("PREPA_SEL"))

        Using o = OdbcOuverte()
            ADONETTools.SqlExecute(o, "DROP TABLE IF EXISTS T_PREPA")
            ADONETTools.SqlExecute(o, "CREATE TABLE T_PREPA (Code VARCHAR(15), Qte INT NULL)")
            Dim st = ADONETTools.Statement.Add("PREPA_ODBC", "INSERT INTO T_PREPA VALUES (?, ?)", o)
            ' The ODBC statement binds parameters by name; Nothing must be stored as NULL, and
            ' Nothing is set before each execution so no value carries over.
            st.SetParams("Code", "B") : st.SetParams("Qte", Nothing) : st.ExecuteNonQuery()
            st.SetParams("Code", "A") : st.SetParams("Qte", 0) : st.ExecuteNonQuery()
            ADONETTools.Statement.remove("PREPA_ODBC")
            ' B's NULL quantity prints empty and A's zero prints 0, giving A=0;B=.
            Assert.Equal("A=0;B=", String.Join(";", ADONETTools.QueryToDataTable(o, "SELECT Code, Qte FROM T_PREPA ORDER BY Code").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1).ToString)))
        End Using
    End Sub

    <Fact>
    Public Sub TexteSQL_RemplaceLesObjetsEtEchappeLike()
        Dim req As String = "SELECT * FROM [@SYM_PRIX] T0 JOIN [@SYM_PRIX2] T1 ON 1=1 JOIN dbo.vPrix V ON 1=1 JOIN @vPrix ON 1=1 JOIN vPrix-old ON 1=1"
        ' Only whole object names are replaced: [@SYM_PRIX] changes but [@SYM_PRIX2] does not;
        ' VPRIX matches vPrix without regard to case and dbo. is kept, while @vPrix and vPrix-old
        ' stay as they are.
        Assert.Equal("SELECT * FROM [@SYM_TARIF] T0 JOIN [@SYM_PRIX2] T1 ON 1=1 JOIN dbo.vTarifs V ON 1=1 JOIN @vPrix ON 1=1 JOIN vPrix-old ON 1=1",
                     ADOTools.ReplaceSQLObjectInReqSql(ADOTools.ReplaceSQLObjectInReqSql(req, "@SYM_PRIX", "@SYM_TARIF"), "VPRIX", "vTarifs"))
        ' The result is converted with CBool; the search finds the whole name @SYM_PRIX2.
        Assert.True(CBool(ADOTools.ExistsSQLObjectInReqSql(req, "@SYM_PRIX2")))
        Assert.False(CBool(ADOTools.ExistsSQLObjectInReqSql("SELECT * FROM [@SYM_PRIX2]", "@SYM_PRIX")))
        ' The dot in dbo.vPrix is taken literally, so dboXvPrix does not match.
        Assert.False(CBool(ADOTools.ExistsSQLObjectInReqSql("SELECT * FROM dboXvPrix", "dbo.vPrix")))
        ' The underscore is escaped with \, [ is written as [[], the apostrophe is doubled and %
        ' is left as a wildcard, with ESCAPE '\' appended.
        Assert.Equal("LIKE 'A\_B[[]1%''' ESCAPE '\'", ADOTools.BuildLikeEscapeOperator("A_B[1%'"))
    End Sub

    <Fact>
    Public Sub DiffTables_ListeLesEcarts()
        Dim cn As ADODB.Connection = ADOTools.CreateADOCnx(NewCompanyCnx("OBSATIX_DIFF"))
        cn.Execute("CREATE TABLE REF (ItemCode VARCHAR(10), ItemName VARCHAR(20), Price REAL)")
        cn.Execute("INSERT INTO REF VALUES ('A1', 'Vis', 10), ('B2', 'Écrou', 4), ('C3', 'Clou', 2)")
        cn.Execute("CREATE TABLE CTRL (ItemCode VARCHAR(10), ItemName VARCHAR(20), Price REAL)")
        cn.Execute("INSERT INTO CTRL VALUES ('A1', 'Vis', 12), ('C3', 'Clou', 2), ('D4', 'Rondelle', 1)")
        ' Rows are paired on ItemCode and labelled with ItemName and code: A1's price 10 → 12, B2
        ' only in the reference, D4 only in the checked table; the equal row C3 gives no line, and
        ' lines are joined by CrLf.
        Assert.Equal({"Vis (A1) : Price 10 → 12", "Écrou (B2) : absente de la table à contrôler", "Rondelle (D4) : absente de la table de ref"},
                     ADOTools.DiffTables(cn, cn, "SELECT * FROM REF", "SELECT * FROM CTRL", "ItemCode", "T0.ItemCode", "ItemName").Split({vbCrLf}, StringSplitOptions.None))
        ' With no difference the result is the text False, not an empty string.
        Assert.Equal("False", ADOTools.DiffTables(cn, cn, "SELECT * FROM REF", "SELECT * FROM REF", "ItemCode", "T0.ItemCode", "ItemName"))
    End Sub

    <Fact>
    Public Sub ListesEtGrilles_WinForms()
        Dim cn As ADODB.Connection = ADOTools.CreateADOCnx(NewCompanyCnx("OBSATIX_LISTES"))
        cn.Execute("CREATE TABLE OWHS (WhsCode VARCHAR(8), WhsName VARCHAR(50))")
        cn.Execute("INSERT INTO OWHS VALUES ('01', 'Central'), ('02', 'Annexe')")
        Using cb As New ComboBox
            ADOTools.CBLoadServerType(cb)
            ' The items are the server type names in exactly this order.
            Assert.Equal("MSSQL,MSSQL2005,MSSQL2008,MSSQL2012,MSSQL2014,HANADB,MSSQL2016,MSSQL2017,MSSQL2019,MySQL,ACCESS", String.Join(",", cb.Items.Cast(Of Object)))
            cb.Text = "02"
            ' The text set before loading, 02, is kept through the load when True is passed as
            ' fourth argument.
            ADOTools.CBLoadFromQuery(cb, cn, "SELECT WhsCode FROM OWHS ORDER BY WhsCode", True)
            Assert.Equal("01,02", String.Join(",", cb.Items.Cast(Of Object)))
            Assert.Equal("02", cb.Text)
            ' With pUseDuplet a two-column query gives Duplet items whose display text is the
            ' second column and whose Code is the first.
            ADOTools.CBLoadFromQuery(cb, cn, "SELECT WhsCode, WhsName FROM OWHS ORDER BY WhsCode", pUseDuplet:=True)
            Assert.Equal("Annexe", cb.Items(1).ToString)
            Assert.Equal("02", CType(cb.Items(1), Objets.Duplet).Code)
        End Using
        ' Opened non-modal, so the call returns and the form can be found among the open forms by
        ' its title; its one label shows the row count.
        ADOTools.ShowSQLResult(cn, "SELECT * FROM OWHS", "Entrepôts", pModale:=False)
        Using f As Form = Application.OpenForms.Cast(Of Form).Last(Function(x) x.Text = "Entrepôts")
            Assert.Equal("2 ligne(s)", f.Controls.OfType(Of Label).Single.Text)
        End Using
        Using g As New DataGridView
            g.Columns.Add("Code", "Code") : g.Columns.Add("Qte", "Quantité")
            g.Rows.Add("A", "1") : g.Rows.Add("", "0,00") : g.Rows.Add("B", "5")
            DataGridViewTools.NumeroteLignes(g)
            ' Row headers are numbered from 1, so the third row reads 3.
            Assert.Equal("3", g.Rows(2).HeaderCell.Value)
            ' With True, a row holding only "" and "0,00" counts as empty; without it, the 0,00
            ' cell makes it not empty.
            Assert.True(DataGridViewTools.RowTools.IsEmpty(g.Rows(1), True))
            Assert.False(DataGridViewTools.RowTools.IsEmpty(g.Rows(1)))
            ' B is replaced by C in the Code column over all rows.
            DataGridViewTools.SearchAndReplace(g, DataGridViewTools.enSelectionLignes.Toutes, "Code", "B", "C")
            g.Rows(0).Selected = True
            ' Row 0 (A) is deleted, leaving the blank row and C, after which D is added.
            DataGridViewTools.DeleteSelectedRows(g)
            g.Rows.Add("D")
            Dim dt As DataTable = DataGridViewTools.DGVToDataTable(g)
            ' Empty or unset cells come out as empty text, and the column caption is taken from
            ' the header text.
            Assert.Equal(";0,00|C;5|D;", String.Join("|", dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ";" & r(1))))
            Assert.Equal("Quantité", dt.Columns("Qte").Caption)
            ' With RemplaceDansTexte and an empty search text, every Qte value, including D's
            ' unset one, becomes 7.
            DataGridViewTools.SearchAndReplace(g, DataGridViewTools.enSelectionLignes.Toutes, "Qte", "", "7", DataGridViewTools.enTypeRemplace.RemplaceDansTexte)
            Assert.Equal("7|7|7", String.Join("|", g.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(1).Value)))
        End Using
    End Sub

    <Fact>
    Public Sub InsertBeforeSelectedRow_CollerDuPressePapier()
        Dim refus As Integer = 0
        ' A modal message box runs its own message loop, so this timer still ticks and closes any
        ' message box, counting each one as a refused paste.
        Using g As New DataGridView, t As New Timer With {.Interval = 100}
            ' Chaque boîte de message (refus du collage) est comptée et fermée
            AddHandler t.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToList
                                       refus += 1 : f.Close()
                                   Next
                               End Sub
            t.Start()
            g.Columns.Add("Code", "Code") : g.Columns.Add("Qte", "Quantité")
            g.Rows.Add("Z", "9")
            g.Rows(0).Cells(0).Selected = True
            ' Each line has three fields for a two-column grid, and only the last two are pasted:
            ' 1 A 1 gives A and 1, inserted above the selected Z row.
            Clipboard.SetText("1" & vbTab & "A" & vbTab & "1" & vbCrLf & "2" & vbTab & "B" & vbTab & "2")
            DataGridViewTools.ClipBoardTools.InsertBeforeSelectedRow(g)
            Assert.Equal(0, refus)
            Assert.Equal("A1|B2|Z9", String.Join("|", g.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(0).Value & r.Cells(1).Value)))
            Clipboard.SetText("3" & vbTab & "C" & vbTab & "3" & vbTab & "X")
            ' A line with four fields is refused with one message and no row: three rows plus the
            ' new row keep the count at 4.
            DataGridViewTools.ClipBoardTools.InsertBeforeSelectedRow(g)
            Assert.Equal(1, refus)
            Assert.Equal(4, g.Rows.Count)
        End Using
        ' Colonne combo liée à une table valeur/libellé seulement : le libellé collé donne la valeur
        Using f As New Form, g As New DataGridView, tb As New DataTable
            tb.Columns.Add("Code") : tb.Columns.Add("Nom")
            tb.Rows.Add("01", "Central") : tb.Rows.Add("02", "Annexe")
            f.Controls.Add(g)
            ' The combo column stores Code and shows Nom; pasting the label Annexe must store its
            ' value, 02.
            g.Columns.Add(New DataGridViewComboBoxColumn With {.Name = "Whs", .DataSource = tb, .ValueMember = "Code", .DisplayMember = "Nom"})
            g.Rows(0).Cells(0).Selected = True
            Clipboard.SetText("1" & vbTab & "Annexe")
            DataGridViewTools.ClipBoardTools.InsertBeforeSelectedRow(g)
            Assert.Equal("02", g.Rows(0).Cells(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub Planification_ParLeRegistre()
        Dim app As String = "B1APL_Tests_" & Guid.NewGuid().ToString("N")
        ' The scheduling settings are saved as XML, active with an interval of 1, under the
        ' LocalMachine key that the cleanup removes.
        Objets.GlobalSaveSetting(app, "Planif", "MAJ", New ExecutionProperties With {.Actif = True, .Intervalle = 1}.ToXML)
        Try
            Dim planif As New clsPlanifTools(app, "Planif", "MAJ", False, False)
            ' With no last run recorded the task is executable; once the last run is set to now it
            ' is not, within the interval.
            Assert.True(planif.IsExecutable())
            planif.SetLastExecDate(Now)
            Assert.False(planif.IsExecutable())
            ' SetLastExecDate writes back into the same registry value, which is read and parsed
            ' again here.
            Assert.Equal(Today, ExecutionProperties.FromXML(Objets.GlobalGetSetting(app, "Planif", "MAJ")).LastExecution.Date)
        Finally
            ' The cleanup sits in Finally so the key is removed even when an assertion fails.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\" & app)
        End Try
    End Sub

    <Fact>
    Public Sub Chrono_MesureEtTours()
        ' With both flags True each reading acts as a lap: the first covers the 300 ms sleep, and
        ' the next one, taken right after, is near zero.
        Dim tours As New clsChrono(True, True)
        Threading.Thread.Sleep(300)
        Assert.InRange(tours.ValueSeconds, 0.25, 5)
        Assert.InRange(tours.ValueSeconds, 0, 0.2)
        Dim c As New clsChrono(True)
        Threading.Thread.Sleep(100)
        Assert.EndsWith(" secs", c.ToString)
        Dim fige As Long = c.Value
        Threading.Thread.Sleep(50)
        ' After the first reading the value no longer moves: 50 ms later it is unchanged.
        Assert.Equal(fige, c.Value)
    End Sub

    <Fact>
    Public Sub Regles_TypesDeServeur()
        ' Every MSSQL version simplifies to MSSQL, while HANADB and MySQL keep their own value.
        Assert.Equal(ADOTools.en_DataServerTypesSimple.MSSQL, ADOTools.SimplifiedServerType(ST.MSSQL2019))
        Assert.Equal(ADOTools.en_DataServerTypesSimple.HANADB, ADOTools.SimplifiedServerType(ST.HANADB))
        Assert.Equal(ADOTools.en_DataServerTypesSimple.MySQL, ADOTools.SimplifiedServerType(ST.MySQL))
        Assert.Equal(ADONETTools.en_DataServerTypesSimple.MSSQL, ADONETTools.SimplifiedServerType(ADONETTools.en_DataServerTypes.MSSQL2005))
        Assert.Equal(ST.HANADB, ADOTools.Str2ServerType("HANADB"))
        ' Str2ServerType accepts either the type's name or its numeric value as text.
        Assert.Equal(ST.HANADB, ADOTools.Str2ServerType("9"))
        ' With the trusted flag, Integrated Security replaces user and password; MSSQL2005 selects
        ' SQLNCLI and the instance name is kept.
        Assert.Equal("Provider=SQLNCLI;Integrated Security=SSPI;Data Source=srv\inst;Initial Catalog=SBO", ADOTools.GetConnectionStringFromParameters("srv\inst", ST.MSSQL2005, "u", "p", True, "SBO"))
        ' With no database argument the Initial Catalog part is omitted; type value 6 gives
        ' SQLNCLI10.
        Assert.Equal("Provider=SQLNCLI10;Data Source=srv;User ID=u;Password=p", ADOTools.GetConnectionStringFromParameters("srv", CType(6, ST), "u", "p", False))
    End Sub

    <Fact>
    Public Sub Regles_FormeHanaBaseArobaseServeur()
        ' The HANA driver name depends on whether the process is 64-bit.
        Dim pilote As String = "DRIVER={" & If(Environment.Is64BitProcess, "HDBODBC", "HDBODBC32") & "};UID=u;PWD=p;SERVERNODE="
        ' In the form name@server the part before @ becomes DATABASENAME and the rest SERVERNODE;
        ' with the fifth argument False, SBO is not written.
        Assert.Equal(pilote & "hdb:30013;DATABASENAME=NDB", ADOTools.GetConnectionStringFromParameters("NDB@hdb:30013", ST.HANADB, "u", "p", False, "SBO"))
        ' Without @ there is no DATABASENAME, and with the fifth argument True, SBO is written as
        ' DATABASE.
        Assert.Equal(pilote & "hdb:30015;DATABASE=SBO", ADOTools.GetConnectionStringFromParameters("hdb:30015", ST.HANADB, "u", "p", True, "SBO"))
        ' For an SQL Server type the @ form gives the Initial Catalog from the part before @.
        Assert.Equal("Provider=SQLNCLI11;Data Source=srv:30013;User ID=u;Password=p;Initial Catalog=NDB", ADOTools.GetConnectionStringFromParameters("NDB@srv:30013", ST.MSSQL2016, "u", "p", False))
        ' The ODBC builder turns the @ form into a HANA driver string even with type MSSQL2012,
        ' and writes both names.
        Assert.Equal(pilote & "hdb:30013;DATABASENAME=NDB;DATABASE=SBO",
                     ADONETTools.GetConnectionStringFromParameters(GetType(OdbcConnection), "NDB@hdb:30013", "u", "p", True, "SBO", ADONETTools.en_DataServerTypes.MSSQL2012))
    End Sub

    <Fact>
    Public Sub Regles_TypesNonGeresLevent()
        ' MySQL has no connection string rule here, and the message names the type.
        Dim e As Exception = Assert.Throws(Of Exception)(Function() ADOTools.GetConnectionStringFromParameters("srv", ST.MySQL, "u", "p", False))
        Assert.Contains("MySQL", e.Message)
        Assert.Throws(Of Exception)(Function() ADOTools.GetConnectionStringFromParameters("srv", ST.ACCESS, "u", "p", False))
        Assert.Throws(Of Exception)(Function() ADONETTools.GetConnectionStringFromParameters(GetType(OdbcConnection), "srv", "u", "p", False, "SBO", ADONETTools.en_DataServerTypes.MySQL))
        ' A type that is not a known connection class is refused.
        Assert.Throws(Of Exception)(Function() ADONETTools.GetConnectionStringFromParameters(GetType(String), "srv", "u", "p", False))
        Assert.Throws(Of Exception)(Function() ADOTools.SimplifiedServerType(ST.ACCESS))
        Dim cn As ADODB.Connection = Maria()
        ' Each of these operations is expected to be refused for the server type given; the two
        ' foreign key calls raise InvalidOperationException, the others a plain Exception.
        Assert.Throws(Of Exception)(Function() ADOTools.GetParametersOfProcedure(cn, DB, "P_CATALOGUE", ST.MySQL))
        Assert.Throws(Of Exception)(Function() ADOTools.TypeExists(cn, DB, "T", ST.MSSQL))
        Assert.Throws(Of InvalidOperationException)(Function() ADOTools.GetForeignKeys(cn, DB, "T", ST.MySQL))
        Assert.Throws(Of InvalidOperationException)(Sub() ADOTools.AddForeignKey(cn, DB, New ADOTools.FKDefinition, ST.MySQL))
        Assert.Throws(Of Exception)(Function() ADOTools.ObjectsDependant(cn, DB, "V_CATALOGUE", ST.MySQL))
        Assert.Throws(Of Exception)(Sub() ADOTools.RenameSQLObject(cn, DB, "V_CATALOGUE", "V_CATALOGUEB", , , ST.ACCESS))
    End Sub
End Class
