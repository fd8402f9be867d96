// Stand-in for ADOX: Catalog, Tables, Table, Columns, Column (renaming), Indexes, Index over the
// schema of an ADODB stand-in connection (GetSchema on SQLite, information_schema on ODBC).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace ADOX
{
    public class Catalog
    {
        Tables tables;
        public ADODB.Connection ActiveConnection { get; set; }
        public Tables Tables => tables ?? (tables = new Tables(Cn));
        ADODB.Connection Cn => ActiveConnection?.Db != null ? ActiveConnection : throw new InvalidOperationException("Connexion non ouverte.");

        // SQLite : GetSchema ; ODBC (GetSchema absent sous Mono) : information_schema
        internal static List<string> Names(ADODB.Connection cn, string coll, string table)
        {
            var l = new List<string>();
            if (cn.IsSqlite)
            {
                var t = table == null ? cn.Db.GetSchema(coll) : cn.Db.GetSchema(coll, new[] { null, null, table });
                foreach (DataRow r in t.Rows) l.Add(r[table == null ? "TABLE_NAME" : "INDEX_NAME"] as string);
            }
            else
            {
                var c = new ADODB.Command { ActiveConnection = cn, CommandText = table == null ? "SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = ?" : "SELECT INDEX_NAME FROM information_schema.STATISTICS WHERE TABLE_SCHEMA = ? AND TABLE_NAME = ?" };
                c.Parameters[0].Value = cn.Db.Database;
                if (table != null) c.Parameters[1].Value = table;
                for (var rs = c.Execute(); !rs.EOF; rs.MoveNext()) l.Add(rs.Fields[0].Value as string);
            }
            return l.Where(n => !string.IsNullOrEmpty(n)).Distinct().ToList();
        }
        internal static T Find<T>(List<T> l, object index, Func<T, string> name)
        {
            if (index is string s) return l.Find(x => string.Equals(name(x), s, StringComparison.OrdinalIgnoreCase)) ?? throw new IndexOutOfRangeException("Élément introuvable : " + s);
            return l[Convert.ToInt32(index)];
        }
    }

    public class Tables
    {
        readonly List<Table> list;
        internal Tables(ADODB.Connection cn) { list = Catalog.Names(cn, "Tables", null).Select(n => new Table(cn, n)).ToList(); }
        public int Count => list.Count;
        public Table this[object Index] => Catalog.Find(list, Index, t => t.Name);
    }

    /// <summary>
    /// Table carries only a name and its columns and indexes here; an ADOX Table also has a Type
    /// such as TABLE, VIEW or SYSTEM TABLE.
    /// </summary>
    public class Table
    {
        readonly ADODB.Connection cn;
        internal Table(ADODB.Connection c, string n) { cn = c; Name = n; }
        public string Name { get; }
        public Columns Columns => new Columns(cn, this);
        public Indexes Indexes => new Indexes(Catalog.Names(cn, "Indexes", Name).Select(n => new Index(n)).ToList());
    }

    public class Columns
    {
        readonly List<Column> list;
        internal Columns(ADODB.Connection cn, Table t)
        {
            var f = cn.Execute("SELECT * FROM " + cn.Quote(t.Name) + " WHERE 1=0").Fields;
            list = Enumerable.Range(0, f.Count).Select(i => new Column(cn, t, f[i].Name)).ToList();
        }
        public Column this[object Index] => Catalog.Find(list, Index, c => c.Name);
    }

    /// <summary>
    /// Column carries only Name here; an ADOX Column also has Type, DefinedSize, Attributes and
    /// Properties.
    /// </summary>
    public class Column
    {
        readonly ADODB.Connection cn;
        readonly Table table;
        string name;
        internal Column(ADODB.Connection c, Table t, string n) { cn = c; table = t; name = n; }
        public string Name
        {
            get => name;
            set
            {
                cn.Execute("ALTER TABLE " + cn.Quote(table.Name) + " RENAME COLUMN " + cn.Quote(name) + " TO " + cn.Quote(value), null, 129);
                name = value;
            }
        }
    }

    public class Indexes : IEnumerable
    {
        readonly List<Index> list;
        internal Indexes(List<Index> l) { list = l; }
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class Index
    {
        internal Index(string n) { Name = n; }
        public string Name { get; }
    }
}
