// Stand-in for ADO (ADODB): Connection, Recordset, Command, Fields, Parameters, Stream over ADO.NET.
// An SQL Server provider opens <SAPQUADATEC_DATA>/<Initial Catalog>.sqlite; DRIVER=/DSN= goes to ODBC.
// Bridge: "USE [<that catalog>];", which switches back to the company database, does nothing on SQLite.
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using Mono.Data.Sqlite;

[assembly: InternalsVisibleTo("ADOX")]
namespace ADODB
{
    public class Connection : Connection15
    {
        internal DbConnection Db;
        DbTransaction tx;
        string catalog;
        public string ConnectionString { get; set; } = "";
        public int CommandTimeout { get; set; } = 30;
        public CursorLocationEnum CursorLocation { get; set; } = CursorLocationEnum.adUseServer;

        public void Open()
        {
            if (Db != null) throw new InvalidOperationException("La connexion est déjà ouverte.");
            var b = new DbConnectionStringBuilder(true) { ConnectionString = ConnectionString };
            string V(string k) => b.TryGetValue(k, out var o) ? o.ToString() : "";
            string prov = V("Provider").ToUpperInvariant();
            if (b.ContainsKey("Driver") || b.ContainsKey("DSN"))
            {
                if (b.Remove("Provider")) Db = new OdbcConnection(b.ConnectionString);
                else Db = new OdbcConnection(ConnectionString);
            }
            else if (prov.StartsWith("SQLNCLI") || prov.StartsWith("SQLOLEDB") || prov.StartsWith("MSOLEDBSQL"))
            {
                string dir = Environment.GetEnvironmentVariable("SAPQUADATEC_DATA"), cat = V("Initial Catalog");
                if (cat == "") cat = V("Database");
                if (string.IsNullOrEmpty(dir)) throw new InvalidOperationException("SAPQUADATEC_DATA n'est pas défini.");
                string f = Path.Combine(dir, cat + ".sqlite");
                if (cat == "" || !File.Exists(f)) throw new InvalidOperationException("Base introuvable : " + f);
                Db = new SqliteConnection("Data Source=" + f + ";Version=3");
                catalog = cat;
            }
            else throw new NotSupportedException("Fournisseur non géré : " + V("Provider"));
            try { Db.Open(); } catch { Db = null; throw; }
        }

        internal bool IsSqlite => Db is SqliteConnection;
        internal string Quote(string n) => IsSqlite ? "\"" + n.Replace("\"", "\"\"") + "\"" : new OdbcCommandBuilder().QuoteIdentifier(n, (OdbcConnection)Db);

        internal DbCommand NewCommand(string sql, int timeout)
        {
            if (Db == null) throw new InvalidOperationException("La connexion est fermée.");
            var c = Db.CreateCommand();
            c.CommandText = sql; c.CommandTimeout = timeout; c.Transaction = tx;
            return c;
        }

        /// <summary>
        /// Only the first result set of a batch is loaded into the Recordset; ADO reaches later
        /// ones through NextRecordset.
        /// </summary>
        internal Recordset Run(DbCommand c, bool noRecords)
        {
            lock (this)
            {
                if (noRecords) { c.ExecuteNonQuery(); return null; }
                using (var r = c.ExecuteReader()) return new Recordset(r, c.CommandText);
            }
        }

        /// <summary>
        /// RecordsAffected is ignored here, whereas ADO sets it to the number of rows the statement
        /// changed; Options is only checked for adExecuteNoRecords.
        /// </summary>
        public Recordset Execute(string CommandText, object RecordsAffected = null, int Options = -1)
        {
            if (IsSqlite && System.Text.RegularExpressions.Regex.Match(CommandText, @"^\s*USE \[(.*)\];?\s*$").Groups[1].Value == catalog) return new Recordset();
            using (var c = NewCommand(CommandText, CommandTimeout))
                return Run(c, Options != -1 && (Options & (int)ExecuteOptionEnum.adExecuteNoRecords) != 0);
        }

        /// <summary>
        /// A second BeginTrans throws and the level returned is always 1, whereas ADO returns the
        /// nesting level on providers that allow nested transactions.
        /// </summary>
        public int BeginTrans()
        {
            if (tx != null) throw new InvalidOperationException("Une transaction est déjà ouverte.");
            if (Db == null) throw new InvalidOperationException("La connexion est fermée.");
            tx = Db.BeginTransaction();
            return 1;
        }
        public void CommitTrans() { EndTrans().Commit(); }
        public void RollbackTrans() { EndTrans().Rollback(); }
        DbTransaction EndTrans()
        {
            var t = tx ?? throw new InvalidOperationException("Aucune transaction n'est active.");
            tx = null;
            return t;
        }
    }

    public class Recordset
    {
        List<object[]> rows;
        int pos;
        Fields fields;
        /// <summary>
        /// CursorLocation is stored but never read in this stub, as is the Connection's, while ADO
        /// uses it to choose between the server cursor and the client cursor engine.
        /// </summary>
        public CursorLocationEnum CursorLocation { get; set; } = CursorLocationEnum.adUseServer;
        public string Source { get; private set; } = "";

        public Recordset() { }
        internal Recordset(DbDataReader r, string source) { Load(r, source); }

        void Load(DbDataReader r, string source)
        {
            Source = source;
            if (r.FieldCount == 0) return; // pas de jeu de résultats : le recordset reste fermé, comme sous ADO
            System.Data.DataTable st = null;
            try { st = r.GetSchemaTable(); } catch { }
            var fl = new List<Field>();
            for (int i = 0; i < r.FieldCount; i++)
            {
                int size = -1;
                if (st != null && i < st.Rows.Count && st.Rows[i]["ColumnSize"] is int n && n > 0 && n < 0x3FFFFFFF && !(st.Rows[i]["IsLong"] is true)) size = n;
                fl.Add(new Field(this, i, r.GetName(i), r.GetFieldType(i), size));
            }
            rows = new List<object[]>();
            while (r.Read()) { var v = new object[r.FieldCount]; r.GetValues(v); rows.Add(v); }
            fields = new Fields(fl);
            pos = 0;
        }

        /// <summary>
        /// CursorType, LockType and Options are ignored and every row is read into memory at once,
        /// unlike ADO, where the cursor and lock types decide how rows are fetched and whether they
        /// can be updated.
        /// </summary>
        public void Open(string Source, Connection ActiveConnection = null, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified, LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1)
        {
            if (rows != null) throw new InvalidOperationException("Opération non autorisée si l'objet est ouvert.");
            if (ActiveConnection == null) throw new ArgumentNullException(nameof(ActiveConnection));
            using (var c = ActiveConnection.NewCommand(Source, ActiveConnection.CommandTimeout))
            lock (ActiveConnection)
            using (var r = c.ExecuteReader()) Load(r, Source);
        }

        List<object[]> Rows => rows ?? throw new InvalidOperationException("Opération non autorisée si l'objet est fermé.");
        internal object Get(int i)
        {
            if (EOF) throw new InvalidOperationException("BOF ou EOF est égal à True, ou l'enregistrement actuel a été supprimé.");
            return rows[pos][i];
        }
        public bool EOF => pos >= Rows.Count;
        /// <summary>
        /// RecordCount always gives the loaded row count here, while ADO gives -1 for a
        /// forward-only server-side cursor.
        /// </summary>
        public int RecordCount => Rows.Count;
        public int State => (int)(rows == null ? ObjectStateEnum.adStateClosed : ObjectStateEnum.adStateOpen);
        public Fields Fields { get { _ = Rows; return fields; } }
        public Field this[object Index] => Fields[Index];
        public void MoveNext() { if (EOF) throw new InvalidOperationException("EOF est égal à True."); pos++; }
        public void Close() { _ = Rows; rows = null; fields = null; }
    }

    public class Fields
    {
        readonly List<Field> list;
        internal Fields(List<Field> l) { list = l; }
        public int Count => list.Count;
        public Field this[object Index]
        {
            get
            {
                if (Index is string s)
                    return list.Find(f => string.Equals(f.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new IndexOutOfRangeException("Élément introuvable dans la collection : " + s);
                int i = Convert.ToInt32(Index);
                if (i < 0 || i >= list.Count) throw new IndexOutOfRangeException("Élément introuvable dans la collection : " + i);
                return list[i];
            }
        }
    }

    public class Field
    {
        readonly Recordset rs;
        readonly int ord;
        internal Field(Recordset r, int i, string name, System.Type t, int size)
        {
            rs = r; ord = i; Name = name;
            var c = System.Type.GetTypeCode(t);
            bool known = size > 0;
            DefinedSize = size;
            if (t == typeof(byte[])) { this.Type = known ? DataTypeEnum.adVarBinary : DataTypeEnum.adLongVarBinary; if (!known) DefinedSize = int.MaxValue; }
            else if (t == typeof(Guid)) this.Type = DataTypeEnum.adGUID;
            else if (t == typeof(TimeSpan)) this.Type = DataTypeEnum.adDBTime;
            else this.Type = c switch
            {
                TypeCode.String => known ? DataTypeEnum.adVarWChar : DataTypeEnum.adLongVarWChar,
                TypeCode.Char => DataTypeEnum.adWChar,
                TypeCode.DateTime => DataTypeEnum.adDBTimeStamp,
                TypeCode.Boolean => DataTypeEnum.adBoolean,
                TypeCode.Byte => DataTypeEnum.adUnsignedTinyInt,
                TypeCode.Int16 => DataTypeEnum.adSmallInt,
                TypeCode.Int32 => DataTypeEnum.adInteger,
                TypeCode.Int64 => DataTypeEnum.adBigInt,
                TypeCode.Single => DataTypeEnum.adSingle,
                TypeCode.Double => DataTypeEnum.adDouble,
                TypeCode.Decimal => DataTypeEnum.adNumeric,
                _ => DataTypeEnum.adVariant
            };
        }
        public string Name { get; }
        public DataTypeEnum Type { get; }
        public int DefinedSize { get; }
        /// <summary>
        /// Value is read-only here; in ADO a field's Value can also be assigned to change the
        /// current row.
        /// </summary>
        public object Value => rs.Get(ord);
    }

    public class Command
    {
        public string CommandText { get; set; } = "";
        public CommandTypeEnum CommandType { get; set; } = CommandTypeEnum.adCmdUnknown;
        public Connection ActiveConnection { get; set; }
        public int CommandTimeout { get; set; } = 30;
        /// <summary>
        /// Prepared is kept but has no effect in this stub; in ADO it asks the provider to compile
        /// the command before its first execution.
        /// </summary>
        public bool Prepared { get; set; }
        public Parameters Parameters { get; }
        public Command() { Parameters = new Parameters(this); }

        bool Proc => CommandType == CommandTypeEnum.adCmdStoredProc;
        Connection Cn => ActiveConnection ?? throw new InvalidOperationException("La connexion de la commande n'est pas définie.");

        // Liste les paramètres : marqueurs ? du texte, ou ceux de la procédure (ODBC, information_schema)
        internal List<Parameter> Derive()
        {
            var l = new List<Parameter>();
            if (Proc)
            {
                if (Cn.IsSqlite) throw new NotSupportedException("Procédures stockées non gérées par cette base.");
                var c = new Command { ActiveConnection = Cn, CommandText = "SELECT PARAMETER_NAME, PARAMETER_MODE FROM information_schema.PARAMETERS WHERE SPECIFIC_SCHEMA = ? AND SPECIFIC_NAME = ? ORDER BY ORDINAL_POSITION" };
                c.Parameters[0].Value = Cn.Db.Database; c.Parameters[1].Value = CommandText;
                for (var rs = c.Execute(); !rs.EOF; rs.MoveNext())
                {
                    string m = rs.Fields[1].Value as string;
                    l.Add(new Parameter { Name = rs.Fields[0].Value as string ?? "RETURN_VALUE", Direction = m == null ? System.Data.ParameterDirection.ReturnValue : m == "OUT" ? System.Data.ParameterDirection.Output : m == "INOUT" ? System.Data.ParameterDirection.InputOutput : System.Data.ParameterDirection.Input });
                }
                return l;
            }
            char q = '\0';
            foreach (char ch in CommandText)
                if (q != '\0') { if (ch == q) q = '\0'; }
                else if (ch == '\'' || ch == '"' || ch == '[' || ch == '`') q = ch == '[' ? ']' : ch;
                else if (ch == '?') l.Add(new Parameter { Name = "Param" + (l.Count + 1) });
            return l;
        }

        /// <summary>
        /// Execute takes no arguments here, unlike ADO's Command.Execute, which accepts
        /// RecordsAffected, Parameters and Options.
        /// </summary>
        public Recordset Execute()
        {
            var ps = Parameters.List;
            string sql = CommandText;
            if (Proc) // appel ODBC : {? = call nom(?, ?)}
            {
                int n = ps.FindAll(p => p.Direction != System.Data.ParameterDirection.ReturnValue).Count;
                sql = "{" + (n < ps.Count ? "? = " : "") + "call " + sql + "(" + string.Join(", ", new string[n].Select(_ => "?")) + ")}";
            }
            using (var c = Cn.NewCommand(sql, CommandTimeout))
            {
                foreach (var p in ps)
                {
                    var d = c.CreateParameter();
                    d.Direction = p.Direction;
                    d.Value = p.Value ?? DBNull.Value;
                    c.Parameters.Add(d);
                }
                var rs = Cn.Run(c, false);
                for (int i = 0; i < ps.Count; i++)
                    if (ps[i].Direction != System.Data.ParameterDirection.Input) ps[i].Value = c.Parameters[i].Value;
                return rs ?? new Recordset();
            }
        }
    }

    public class Parameters
    {
        readonly Command cmd;
        List<Parameter> list;
        internal Parameters(Command c) { cmd = c; }
        internal List<Parameter> List => list ?? (list = cmd.Derive());
        public void Refresh() { list = cmd.Derive(); }
        public Parameter this[object Index]
        {
            get
            {
                if (Index is string s)
                    return List.Find(p => string.Equals(p.Name.TrimStart('@'), s.TrimStart('@'), StringComparison.OrdinalIgnoreCase)) ?? throw new IndexOutOfRangeException("Paramètre introuvable : " + s);
                int i = Convert.ToInt32(Index);
                if (i < 0 || i >= List.Count) throw new IndexOutOfRangeException("Paramètre introuvable : " + i);
                return List[i];
            }
        }
    }

    public class Parameter
    {
        internal string Name = "";
        internal System.Data.ParameterDirection Direction = System.Data.ParameterDirection.Input;
        public object Value { get; set; }
    }

    public class Stream
    {
        MemoryStream ms;
        public StreamTypeEnum Type { get; set; } = StreamTypeEnum.adTypeText;
        public void Open() { ms = new MemoryStream(); }
        public void Write(object Buffer)
        {
            if (ms == null || Type != StreamTypeEnum.adTypeBinary) throw new InvalidOperationException("Flux fermé ou non binaire.");
            var b = (byte[])Buffer;
            ms.Write(b, 0, b.Length);
        }
        public void SaveToFile(string FileName, SaveOptionsEnum Options = SaveOptionsEnum.adSaveCreateNotExist)
        {
            if (ms == null) throw new InvalidOperationException("Flux fermé.");
            if (Options != SaveOptionsEnum.adSaveCreateOverWrite && File.Exists(FileName)) throw new IOException("Le fichier existe déjà : " + FileName);
            File.WriteAllBytes(FileName, ms.ToArray());
        }
        public void Close() { ms = null; }
    }
}
