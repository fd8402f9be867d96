// Stand-in for the SAP Business One UI API (SAPbouiCOM): a form's data sources (user, DB, data tables) and the
// grid over a data table. DataTable.ExecuteQuery and DBDataSource.Query read through the DI company (see Db).
// Serialized data table XML: <DataTable Uid><Columns><Column Uid Type MaxLength/></Columns><Rows><Row><Cells>
// <Cell><ColumnUid/><Value/></Cell></Cells></Row></Rows></DataTable>, dates as yyyyMMdd, numbers with a dot.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace SAPbouiCOM
{
    /// <summary>
    /// Keeps a form's data in memory: user data sources hold strings, DB data sources hold one
    /// table's records as display text, and data tables hold typed values filled by query, by
    /// serialized XML or by hand. Look-ups by name try exact case first, then any case, and adds to
    /// the data source collections reject a name already present in any case. A grid reads its data
    /// table to build its columns and its shown rows, which are group rows and leaves that follow
    /// CollapseLevel and the set of expanded group paths.
    /// </summary>
    public class DataSources : UiObject
    {
        internal DataSources(Form f) { DataTables = new DataTables(f); DBDataSources = new DBDataSources(f); }
        public UserDataSources UserDataSources { get; } = new UserDataSources();
        public DBDataSources DBDataSources { get; }
        public DataTables DataTables { get; }
    }

    // Shared look-up of the data source collections: by UID (or table name) or by index.
    public abstract class Named<T> : UiObject, IEnumerable where T : class
    {
        internal readonly List<T> List = new List<T>();
        internal abstract string Key(T x);
        public int Count => List.Count;
        public T Item(object Index) => Index is string s
            ? List.FirstOrDefault(x => Key(x) == s) ?? List.FirstOrDefault(x => string.Equals(Key(x), s, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException(typeof(T).Name + " - introuvable : " + s)
            : List[Convert.ToInt32(Index)];
        internal T Put(T x)
        {
            if (List.Any(y => string.Equals(Key(y), Key(x), StringComparison.OrdinalIgnoreCase))) throw new InvalidOperationException(typeof(T).Name + " - déjà présent : " + Key(x));
            List.Add(x);
            return x;
        }
        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public class UserDataSources : Named<UserDataSource>
    {
        internal override string Key(UserDataSource x) => x.UID;
        public UserDataSource Add(string UID, BoDataType DataType, int Length = 0) => Put(new UserDataSource { UID = UID, DataType = DataType, Length = Length });
    }

    public class UserDataSource : UiObject
    {
        public string UID { get; internal set; }
        public BoDataType DataType { get; internal set; }
        public int Length { get; internal set; }
        public string ValueEx { get; set; } = "";
        public string Value { get => ValueEx; set => ValueEx = value; }
    }

    public class DBDataSources : Named<DBDataSource>
    {
        readonly Form f;
        internal DBDataSources(Form f) { this.f = f; }
        internal override string Key(DBDataSource x) => x.TableName;
        public DBDataSource Add(string TableName) => Put(new DBDataSource(f, TableName));
    }

    // Records of one table, read by Query; values are the text the UI shows (dates yyyyMMdd).
    public class DBDataSource : UiObject
    {
        readonly Form f;
        readonly List<string> fields = new List<string>();
        readonly List<Dictionary<string, string>> recs = new List<Dictionary<string, string>>();
        internal DBDataSource(Form f, string t) { this.f = f; TableName = t; }
        public string TableName { get; }
        public int Offset { get; set; }
        public int Size => recs.Count;
        string Field(object i) => i is string s ? s : fields[Convert.ToInt32(i)];
        public string GetValue(object Index, int RecordNumber) =>
            RecordNumber < recs.Count && recs[RecordNumber].TryGetValue(Field(Index), out var v) ? v : "";
        public void SetValue(object Index, int RecordNumber, string NewVal)
        {
            while (recs.Count <= RecordNumber) recs.Add(new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase));
            recs[RecordNumber][Field(Index)] = NewVal ?? "";
        }
        /// <summary>
        /// Conditions is ignored and every record of the table is read, unlike the UI API, where
        /// the conditions limit which records are loaded.
        /// </summary>
        public void Query(object Conditions = null)
        {
            var r = Db.Query(f.App, "SELECT * FROM \"" + TableName.Replace("\"", "\"\"") + "\"");
            fields.Clear(); recs.Clear(); Offset = 0;
            fields.AddRange(r.Item1.Select(c => c.Name));
            foreach (var row in r.Item2)
                recs.Add(fields.Select((n, i) => (n, v: DataTable.Fmt(r.Item1[i].Type, row[i]))).ToDictionary(x => x.n, x => x.v, StringComparer.OrdinalIgnoreCase));
        }
    }

    public class DataTables : Named<DataTable>
    {
        readonly Form f;
        internal DataTables(Form f) { this.f = f; }
        internal override string Key(DataTable x) => x.UniqueID;
        public DataTable Add(string UID) => Put(new DataTable(f, UID));
    }

    public class DataColumn : UiObject
    {
        public string Name { get; internal set; }
        public BoFieldsType Type { get; internal set; }
        public int MaxLength { get; internal set; }
    }

    public class DataColumns : UiObject, IEnumerable
    {
        readonly DataTable t;
        internal DataColumns(DataTable t) { this.t = t; }
        public int Count => t.Cols.Count;
        public DataColumn Item(object Index) => t.Cols[t.Col(Index)];
        public DataColumn Add(string UID, BoFieldsType ColFieldType, int MaxLength = 0)
        {
            if (t.Cols.Any(c => c.Name == UID)) throw new InvalidOperationException("DataColumn - déjà présente : " + UID);
            var c = new DataColumn { Name = UID, Type = ColFieldType, MaxLength = MaxLength };
            t.Cols.Add(c);
            for (int i = 0; i < t.Data.Count; i++) t.Data[i] = t.Data[i].Concat(new[] { DataTable.Conv(ColFieldType, null) }).ToArray();
            return c;
        }
        public IEnumerator GetEnumerator() => t.Cols.GetEnumerator();
    }

    public class DataRows : UiObject
    {
        readonly DataTable t;
        internal DataRows(DataTable t) { this.t = t; }
        public int Count => t.Data.Count;
        public void Add(int Count = 1) { for (int i = 0; i < Count; i++) t.Data.Add(t.Cols.Select(c => DataTable.Conv(c.Type, null)).ToArray()); }
    }

    // Values are held typed: DateTime for ft_Date, double for decimal kinds, int for integers, else string.
    public class DataTable : UiObject
    {
        readonly Form f;
        internal readonly List<DataColumn> Cols = new List<DataColumn>();
        internal readonly List<object[]> Data = new List<object[]>();
        internal DataTable(Form f, string uid) { this.f = f; UniqueID = uid; Columns = new DataColumns(this); Rows = new DataRows(this); }
        public string UniqueID { get; }
        public DataColumns Columns { get; }
        public DataRows Rows { get; }

        internal int Col(object c)
        {
            if (!(c is string s)) return Convert.ToInt32(c);
            int i = Cols.FindIndex(x => x.Name == s);
            if (i < 0) i = Cols.FindIndex(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase));
            return i >= 0 ? i : throw new ArgumentException("DataTable - colonne introuvable : " + s);
        }
        public object GetValue(object Column, int rowIndex) => Data[rowIndex][Col(Column)];
        public void SetValue(object Column, int rowIndex, object Value) { int c = Col(Column); Data[rowIndex][c] = Conv(Cols[c].Type, Value); }

        static char Kind(BoFieldsType t) => t == BoFieldsType.ft_Date ? 'D' : t == BoFieldsType.ft_Integer || t == BoFieldsType.ft_ShortNumber ? 'I'
            : t == BoFieldsType.ft_AlphaNumeric || t == BoFieldsType.ft_Text || t == BoFieldsType.ft_NotDefined ? 'S' : 'F';
        internal static object Conv(BoFieldsType t, object v)
        {
            var s = v == null || v is DBNull ? "" : v is string x ? x.Trim() : null;
            switch (Kind(t))
            {
                case 'D':
                    return v is DateTime d ? d : s == "" ? new DateTime(1899, 12, 30)
                        : s != null && s.Length == 8 && s.All(char.IsDigit) ? DateTime.ParseExact(s, "yyyyMMdd", CultureInfo.InvariantCulture)
                        : Convert.ToDateTime(v, CultureInfo.InvariantCulture);
                case 'F': return s == "" ? 0d : s != null ? double.Parse(s.Replace(',', '.'), CultureInfo.InvariantCulture) : Convert.ToDouble(v, CultureInfo.InvariantCulture);
                case 'I': return s == "" ? 0 : s != null ? (int)double.Parse(s.Replace(',', '.'), CultureInfo.InvariantCulture) : Convert.ToInt32(v, CultureInfo.InvariantCulture);
                default: return v is DateTime dt ? dt.ToString("yyyyMMdd") : Convert.ToString(v, CultureInfo.InvariantCulture) ?? "";
            }
        }
        internal static string Fmt(BoFieldsType t, object v)
        {
            v = Conv(t, v);
            return v is DateTime d ? d.ToString("yyyyMMdd") : Convert.ToString(v, CultureInfo.InvariantCulture);
        }

        public void ExecuteQuery(string Query)
        {
            var r = Db.Query(f.App, Query);
            Cols.Clear(); Data.Clear();
            Cols.AddRange(r.Item1);
            Data.AddRange(r.Item2.Select(row => row.Select((v, i) => Conv(Cols[i].Type, v)).ToArray()));
        }

        /// <summary>
        /// XmlSelect is ignored, so columns and rows are always written, whereas the UI API can
        /// write the data alone when asked for it.
        /// </summary>
        public string SerializeAsXML(BoDataTableXmlSelect XmlSelect) =>
            new XElement("DataTable", new XAttribute("Uid", UniqueID),
                new XElement("Columns", Cols.Select(c => new XElement("Column", new XAttribute("Uid", c.Name), new XAttribute("Type", (int)c.Type), new XAttribute("MaxLength", c.MaxLength)))),
                new XElement("Rows", Data.Select(r => new XElement("Row", new XElement("Cells", Cols.Select((c, i) =>
                    new XElement("Cell", new XElement("ColumnUid", c.Name), new XElement("Value", Fmt(c.Type, r[i]))))))))).ToString(SaveOptions.DisableFormatting);

        /// <summary>
        /// XmlSelect is ignored here too: the columns are replaced whenever the XML has a Columns
        /// element, and the rows are always replaced.
        /// </summary>
        public void LoadSerializedXML(BoDataTableXmlSelect XmlSelect, string XmlData) => Load(XDocument.Parse(XmlData).Root);
        internal void Load(XElement x)
        {
            var cols = x.Element("Columns");
            if (cols != null)
            {
                Cols.Clear();
                foreach (var c in cols.Elements("Column"))
                    Cols.Add(new DataColumn { Name = (string)c.Attribute("Uid"), Type = Batch.Enum<BoFieldsType>((string)c.Attribute("Type")), MaxLength = (int?)c.Attribute("MaxLength") ?? 0 });
            }
            Data.Clear();
            foreach (var row in x.Element("Rows")?.Elements("Row") ?? Enumerable.Empty<XElement>())
            {
                Rows.Add();
                foreach (var cell in row.Element("Cells")?.Elements("Cell") ?? Enumerable.Empty<XElement>())
                    SetValue((string)cell.Element("ColumnUid"), Data.Count - 1, (string)cell.Element("Value"));
            }
        }
    }

    public class Grid : ItemSpecific
    {
        DataTable dt;
        internal Grid(Item i) : base(i) { Columns = new GridColumns(this); Rows = new GridRows(this); }
        public DataTable DataTable { get => dt ?? (dt = new DataTable(Item.Form, Item.UniqueID)); set => dt = value; }
        public GridColumns Columns { get; }
        public GridRows Rows { get; }
        public BoMatrixSelect SelectionMode { get; set; } = BoMatrixSelect.ms_Auto;
        int level;
        // Setting the collapse level collapses every group.
        public int CollapseLevel { get => level; set { level = value; Rows.Open.Clear(); } }
        public int GetDataTableRowIndex(int rowIndex) => Rows.Build()[rowIndex].Item1;
    }

    public class GridColumnTitle : UiObject
    {
        public string Caption { get; set; }
    }

    public class GridColumn : UiObject
    {
        internal GridColumn(string uid) { UniqueID = uid; TitleObject.Caption = uid; }
        public string UniqueID { get; }
        public BoGridColumnType Type { get; set; }
        public bool Editable { get; set; } = true;
        public bool Visible { get; set; } = true;
        public bool RightJustified { get; set; }
        public int Width { get; set; } = 80;
        public GridColumnTitle TitleObject { get; } = new GridColumnTitle();
    }

    // Every grid column is made as a ComboBoxColumn, so it can be cast to one after its Type is set.
    public class ComboBoxColumn : GridColumn
    {
        internal ComboBoxColumn(string uid) : base(uid) { }
        public ValidValues ValidValues { get; } = new ValidValues();
    }

    // The grid's columns follow its data table's columns; a column keeps its settings while its name stays.
    public class GridColumns : UiObject, IEnumerable
    {
        readonly Grid g;
        List<ComboBoxColumn> list = new List<ComboBoxColumn>();
        internal GridColumns(Grid g) { this.g = g; }
        List<ComboBoxColumn> L
        {
            get
            {
                var names = g.DataTable.Cols.Select(c => c.Name).ToList();
                if (!names.SequenceEqual(list.Select(c => c.UniqueID)))
                    list = names.Select(n => list.FirstOrDefault(c => c.UniqueID == n) ?? new ComboBoxColumn(n)).ToList();
                return list;
            }
        }
        public int Count => L.Count;
        public GridColumn Item(object Index) => Index is string s ? L.FirstOrDefault(c => c.UniqueID == s) ?? throw new ArgumentException("GridColumn - introuvable : " + s) : L[Convert.ToInt32(Index)];
        public IEnumerator GetEnumerator() => L.GetEnumerator();
    }

    // Grid rows: with CollapseLevel n, a group row comes before each change of the first n columns' values,
    // then the data rows (leaves). Groups start collapsed; Expand shows a group's rows (its sub-groups, collapsed, or its leaves).
    public class GridRows : UiObject
    {
        readonly Grid g;
        internal readonly HashSet<string> Open = new HashSet<string>();
        internal GridRows(Grid g) { this.g = g; }
        public SelectedRows SelectedRows { get; } = new SelectedRows();
        // Shown rows: data row index (-1 for a group), parent row, group path (the values of its columns).
        internal List<Tuple<int, int, string>> Build()
        {
            var dt = g.DataTable;
            int n = Math.Max(0, Math.Min(g.CollapseLevel, dt.Cols.Count));
            var res = new List<Tuple<int, int, string>>();
            var keys = new string[n]; var idx = new int[n];
            for (int r = 0; r < dt.Data.Count; r++)
            {
                bool changed = false, shown = true; string path = "";
                for (int l = 0; l < n; l++)
                {
                    string k = Convert.ToString(dt.Data[r][l], CultureInfo.InvariantCulture);
                    path += "\u001f" + k;
                    if (changed || k != keys[l])
                    {
                        changed = true; keys[l] = k;
                        if (shown) { idx[l] = res.Count; res.Add(Tuple.Create(-1, l == 0 ? -1 : idx[l - 1], path)); }
                    }
                    shown = shown && Open.Contains(path);
                }
                if (shown) res.Add(Tuple.Create(r, n == 0 ? -1 : idx[n - 1], (string)null));
            }
            return res;
        }
        public int Count => Build().Count;
        public bool IsLeaf(int RowIndex) => Build()[RowIndex].Item1 >= 0;
        public bool IsExpanded(int RowIndex) => Open.Contains(Build()[RowIndex].Item3 ?? "");
        public void Expand(int RowIndex) { var k = Build()[RowIndex].Item3; if (k != null) Open.Add(k); }
        public int GetParent(int RowIndex) => Build()[RowIndex].Item2;
        public bool IsSelected(int RowIndex) => SelectedRows.L.Contains(RowIndex);
    }

    public class SelectedRows : UiObject
    {
        internal readonly List<int> L = new List<int>();
        public int Count => L.Count;
        public void Clear() => L.Clear();
        public void Add(int RowIndex) { if (!L.Contains(RowIndex)) L.Add(RowIndex); }
        public void AddRange(int RowIndex, int Count) { for (int i = 0; i < Count; i++) Add(RowIndex + i); }
        public void Remove(int RowIndex) => L.Remove(RowIndex);
        public int Item(object Index, BoOrderType OrderType) => (OrderType == BoOrderType.ot_RowOrder ? L.OrderBy(x => x).ToList() : L)[Convert.ToInt32(Index)];
    }
}
