// Stand-in for the SAP Business One DI API company and its database server: each company database is the SQLite file
// <SAPQUADATEC_DATA>/<CompanyDB>.sqlite, opened through Mono.Data.Sqlite. Recordset.DoQuery passes the SQL unchanged except:
//   - "SELECT [DISTINCT] TOP n ..." at the start of a statement becomes "SELECT [DISTINCT] ... LIMIT n" (SQLite has no TOP).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Xml;
using Mono.Data.Sqlite;

namespace SAPquadaTec
{
	/// <summary>
	/// CompanyClass opens one SQLite file per company. The recordsets, bridge, services and
	/// business objects it hands out share its connection, last error and column cache, and run
	/// their SQL through its Cmd, Exec, Scalar, Query and Write helpers. Conv converts between
	/// table values and DI values in both directions. FieldsClass and FieldClass read recordset
	/// rows through delegates that RecordsetClass supplies. Connect must succeed before
	/// GetBusinessObject or any query, since these throw InvalidOperationException while no
	/// connection is open.
	/// </summary>
	public interface ICompany
	{
		string Server { get; set; }
		string CompanyDB { get; set; }
		string UserName { get; set; }
		string Password { get; set; }
		string DbUserName { get; set; }
		string DbPassword { get; set; }
		string LicenseServer { get; set; }
		bool UseTrusted { get; set; }
		BoDataServerTypes DbServerType { get; set; }
		int language { get; set; }
		BoXmlExportTypes XmlExportType { get; set; }
		bool XMLAsString { get; set; }
		bool Connected { get; }
		bool InTransaction { get; }
		string CompanyName { get; }
		int Version { get; }
		UserTables UserTables { get; }
		int Connect();
		void Disconnect();
		string GetContextCookie();
		int SetSboLoginContext(string pContext);
		object GetBusinessObject(BoObjectTypes pType);
		object GetBusinessObjectFromXML(string pXml, int pIndex);
		CompanyService GetCompanyService();
		void StartTransaction();
		void EndTransaction(BoWfTransOpt pOpt);
		void GetLastError(out int pCode, out string pDescription);
		int GetLastErrorCode();
		string GetLastErrorDescription();
		string GetNewObjectKey();
	}
	[ComImport, Guid("5D1C3A0E-7B42-4C6A-9E0F-2A8B6C4D1E73"), CoClass(typeof(CompanyClass))] public interface Company : ICompany { }

	internal class Col { internal string Name, Table = "", Default = ""; internal BoFieldTypes Type; }

	// MarshalByRefObject, as the COM object it stands for: an extension in another AppDomain gets a proxy (clsExtensionBase.init).
	public class CompanyClass : MarshalByRefObject, Company
	{
		internal SqliteConnection Cn;
		int errCode; string errText = "";
		internal string NewKey = "";
		readonly Dictionary<string, List<Col>> cols = new Dictionary<string, List<Col>>(StringComparer.OrdinalIgnoreCase);
		public string Server { get; set; } = "";
		public string CompanyDB { get; set; } = "";
		public string UserName { get; set; } = "";
		public string Password { get; set; } = "";
		public string DbUserName { get; set; } = "";
		public string DbPassword { get; set; } = "";
		public string LicenseServer { get; set; } = "";
		public bool UseTrusted { get; set; }
		public BoDataServerTypes DbServerType { get; set; } = BoDataServerTypes.dst_MSSQL2016;
		public int language { get; set; }
		public BoXmlExportTypes XmlExportType { get; set; }
		public bool XMLAsString { get; set; }
		public bool Connected => Cn != null;
		public bool InTransaction { get; private set; }
		public string CompanyName => Conv.Str(Scalar("SELECT \"CompnyName\" FROM \"OADM\""));
		public int Version => (int)Conv.To(typeof(int), Scalar("SELECT \"Version\" FROM \"CINF\""));
		public UserTables UserTables => new UserTablesClass { C = this };

		public int Connect()
		{
			Err(0, "");
			// Connect reads only CompanyDB and SAPQUADATEC_DATA. Server, UserName, Password and
			// LicenseServer are never checked, so any login connects as long as the file exists.
			// The DI API authenticates them against the database server and licence server.
			string f = Path.Combine(Environment.GetEnvironmentVariable("SAPQUADATEC_DATA") ?? "", (CompanyDB ?? "") + ".sqlite");
			if (string.IsNullOrEmpty(CompanyDB) || !File.Exists(f)) return Err(-1, "Base de données de la société introuvable : " + f);
			try { Cn = new SqliteConnection("Data Source=" + f); Cn.Open(); Exec("PRAGMA busy_timeout=10000"); return 0; }
			catch (Exception e) { Cn = null; return Err(-1, e.Message); }
		}
		public void Disconnect() { Cn?.Close(); Cn = null; InTransaction = false; }
		/// <summary>
		/// This stub gives a fresh random GUID on each call, unlike the DI API, which returns a
		/// cookie that the UI API uses to build a connection context.
		/// </summary>
		public string GetContextCookie() => Guid.NewGuid().ToString("N");
		// The UI stand-in hands over "Key=Value;…" pairs; those naming a property of this class (CompanyDB, UserName, Server…) set it.
		public int SetSboLoginContext(string pContext)
		{
			foreach (var kv in (pContext ?? "").Split(';').Select(s => s.Split(new[] { '=' }, 2)).Where(a => a.Length == 2 && a[1] != ""))
			{
				var p = GetType().GetProperty(kv[0].Trim(), BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
				if (p != null && p.CanWrite) p.SetValue(this, Conv.To(p.PropertyType, kv[1]));
			}
			return Err(0, "");
		}

		public object GetBusinessObject(BoObjectTypes pType)
		{
			if (Cn == null) throw new InvalidOperationException("Société non connectée");
			BO o;
			switch (pType)
			{
				case BoObjectTypes.BoRecordset: case BoObjectTypes.oRecordSet: return new RecordsetClass { C = this };
				case BoObjectTypes.BoBridge: return new SBObobClass { C = this };
				case BoObjectTypes.oItems: o = new ItemsClass(); break;
				case BoObjectTypes.oProductTrees: o = new ProductTreesClass(); break;
				case BoObjectTypes.oBusinessPartners: o = new BusinessPartnersClass(); break;
				case BoObjectTypes.oServiceContracts: o = new ServiceContractsClass(); break;
				case BoObjectTypes.oCustomerEquipmentCards: o = new CustomerEquipmentCardsClass(); break;
				case BoObjectTypes.oUserTables: o = new UserTablesMDClass(); break;
				case BoObjectTypes.oUserFields: o = new UserFieldsMDClass(); break;
				case BoObjectTypes.oUserKeys: o = new UserKeysMDClass(); break;
				case BoObjectTypes.oUserObjectsMD: o = new UserObjectsMDClass(); break;
				case BoObjectTypes.oUserPermissionTree: o = new UserPermissionTreeClass(); break;
				case BoObjectTypes.oQueryCategories: o = new QueryCategoriesClass(); break;
				case BoObjectTypes.oUserQueries: o = new UserQueriesClass(); break;
				case BoObjectTypes.oFormattedSearches: o = new FormattedSearchesRow(); break;
				// Object types outside this switch and DocumentsClass.Tabs throw
				// NotSupportedException in this stub. The DI API creates business objects for many
				// more types.
				default:
					if (!DocumentsClass.Tabs.ContainsKey(pType)) throw new NotSupportedException("Type d'objet non géré : " + pType);
					o = new DocumentsClass(); break;
			}
			o.Init(this, pType);
			return o;
		}
		public object GetBusinessObjectFromXML(string pXml, int pIndex)
		{
			var x = new XmlDocument();
			// The stub picks string or file by whether the text starts with "<" and ignores
			// XMLAsString. The DI API uses XMLAsString to decide whether the argument is XML text
			// or a file name.
			if (pXml.TrimStart().StartsWith("<")) x.LoadXml(pXml); else x.Load(pXml);
			var o = (BO)GetBusinessObject((BoObjectTypes)int.Parse(x.SelectSingleNode("/BOM/BO/AdmInfo/Object").InnerText));
			o.ReadXml(x, pIndex);
			return o;
		}
		public CompanyService GetCompanyService() => new CompanyServiceClass { C = this };

		public void StartTransaction() { if (InTransaction) throw new InvalidOperationException("Transaction déjà ouverte"); Exec("BEGIN"); InTransaction = true; }
		public void EndTransaction(BoWfTransOpt pOpt) { if (!InTransaction) throw new InvalidOperationException("Aucune transaction ouverte"); InTransaction = false; Exec(pOpt == BoWfTransOpt.wf_Commit ? "COMMIT" : "ROLLBACK"); }
		// Runs pWork inside the open transaction, or inside its own one.
		internal void Tx(Action pWork)
		{
			if (InTransaction) { pWork(); return; }
			Exec("BEGIN");
			try { pWork(); Exec("COMMIT"); } catch { Exec("ROLLBACK"); throw; }
		}

		public void GetLastError(out int pCode, out string pDescription) { pCode = errCode; pDescription = errText; }
		public int GetLastErrorCode() => errCode;
		public string GetLastErrorDescription() => errText;
		public string GetNewObjectKey() => NewKey;
		internal int Err(int pCode, string pText) { errCode = pCode; errText = pText; return pCode; }

		// Database helpers: SQL text with @p0, @p1… for the values.
		SqliteCommand Cmd(string pSql, object[] pVals)
		{
			if (Cn == null) throw new InvalidOperationException("Société non connectée");
			var c = Cn.CreateCommand(); c.CommandText = pSql;
			for (int i = 0; i < pVals.Length; i++) c.Parameters.AddWithValue("@p" + i, Conv.Db(pVals[i]));
			return c;
		}
		internal int Exec(string pSql, params object[] pVals) { using (var c = Cmd(pSql, pVals)) return c.ExecuteNonQuery(); }
		internal object Scalar(string pSql, params object[] pVals) { using (var c = Cmd(pSql, pVals)) { var v = c.ExecuteScalar(); return v is DBNull ? null : v; } }
		// Reads every row of the first result set, runs the statements after it, and gives the columns with their DI types.
		internal List<object[]> Query(string pSql, out List<Col> pCols, params object[] pVals)
		{
			var rows = new List<object[]>();
			using (var c = Cmd(pSql, pVals))
			using (var r = c.ExecuteReader())
			{
				pCols = Enumerable.Range(0, r.FieldCount).Select(i => new Col { Name = r.GetName(i), Type = Conv.TypeOf(r.GetDataTypeName(i)), Table = null }).ToList();
				while (r.Read())
				{
					var a = new object[r.FieldCount];
					for (int i = 0; i < a.Length; i++) a[i] = Raw(r, i);
					rows.Add(a);
				}
				while (r.NextResult()) { }
			}
			var cl = pCols;
			foreach (var k in cl.Where(k => k.Type < 0))
			{
				var v = rows.Select(a => a[cl.IndexOf(k)]).FirstOrDefault(o => o != null);
				// A numeric aggregate that is NULL (e.g. MAX(CAST(x AS int)) over no row) reads 0, as its SQL Server type is numeric.
				if (v == null && Regex.IsMatch(k.Name, @"^\s*((SUM|AVG|COUNT)\s*\(|(MAX|MIN)\s*\(\s*CAST\s*\(.*\bAS\s+(INT|NUMERIC|DECIMAL|FLOAT))", RegexOptions.IgnoreCase)) { k.Type = BoFieldTypes.db_Numeric; continue; }
				k.Type = v is int || v is long ? BoFieldTypes.db_Numeric : v is double || v is decimal ? BoFieldTypes.db_Float : v is DateTime ? BoFieldTypes.db_Date : BoFieldTypes.db_Alpha;
			}
			return rows;
		}
		// The source table of each column, asked for only when a caller reads Field.LinkedTable (it runs the query again).
		internal void Tables(string pSql, List<Col> pCols)
		{
			using (var c = Cmd(pSql, new object[0]))
			using (var r = c.ExecuteReader())
			{
				var t = r.GetSchemaTable();
				for (int i = 0; i < pCols.Count && i < t.Rows.Count; i++) pCols[i].Table = Conv.Str(t.Rows[i]["BaseTableName"]);
			}
		}
		static object Raw(SqliteDataReader r, int i)
		{
			if (r.IsDBNull(i)) return null;
			try { return r.GetValue(i); } catch { try { return r.GetString(i); } catch { return null; } }
		}
		internal List<Dictionary<string, object>> Rows(string pSql, params object[] pVals)
		{
			var l = Query(pSql, out var k, pVals);
			return l.Select(a => { var d = Conv.NewRow(); for (int i = 0; i < a.Length; i++) d[k[i].Name] = a[i]; return d; }).ToList();
		}
		internal List<Col> Cols(string pTable)
		{
			if (!cols.TryGetValue(pTable, out var l))
			{
				l = Rows("PRAGMA table_info(\"" + pTable.Replace("\"", "\"\"") + "\")").Select(d => new Col { Name = Conv.Str(d["name"]), Table = pTable, Default = Conv.Str(d["dflt_value"]).Trim('\''), Type = Conv.TypeOf(Conv.Str(d["type"]), BoFieldTypes.db_Alpha) }).ToList();
				cols[pTable] = l;
			}
			return l;
		}
		internal void Forget(string pTable) => cols.Remove(pTable);
		internal static string Q(string pName) => "\"" + pName.Replace("\"", "\"\"") + "\"";
		// Writes one row: an INSERT, or an UPDATE on the key columns; columns the table lacks are left out.
		internal void Write(string pTable, Dictionary<string, object> pRow, string[] pKey, bool pAdd)
		{
			var t = Cols(pTable).Select(k => k.Name).ToList();
			var c = pRow.Keys.Where(k => t.Contains(k, StringComparer.OrdinalIgnoreCase)).ToList();
			var v = c.Select(k => pRow[k]).ToList();
			if (pAdd)
				Exec("INSERT INTO " + Q(pTable) + " (" + string.Join(",", c.Select(Q)) + ") VALUES (" + string.Join(",", c.Select((k, i) => "@p" + i)) + ")", v.ToArray());
			else
			{
				var s = c.Where(k => !pKey.Contains(k, StringComparer.OrdinalIgnoreCase)).ToList();
				if (s.Count == 0) return;
				Exec("UPDATE " + Q(pTable) + " SET " + string.Join(",", s.Select((k, i) => Q(k) + "=@p" + i)) + Where(pKey, s.Count),
					s.Select(k => pRow[k]).Concat(pKey.Select(k => pRow[k])).ToArray());
			}
		}
		internal static string Where(string[] pKey, int pFirst) => " WHERE " + string.Join(" AND ", pKey.Select((k, i) => Q(k) + "=@p" + (pFirst + i)));
		internal object Next(string pTable, string pCol, string pWhere = "", params object[] pVals) => (long)Conv.To(typeof(long), Scalar("SELECT COALESCE(MAX(" + Q(pCol) + "),0)+1 FROM " + Q(pTable) + pWhere, pVals));
	}

	// Conversions between DI values (string, int, double, DateTime, enums) and the values the company tables hold.
	internal static class Conv
	{
		internal static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
		internal static readonly DateTime NoDate = new DateTime(1899, 12, 30);
		internal static object V(Dictionary<string, object> d, string k) => d.TryGetValue(k, out var v) ? v : null;
		internal static Dictionary<string, object> NewRow() => new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
		internal static BoFieldTypes TypeOf(string pDecl, BoFieldTypes pNone = (BoFieldTypes)(-1))
		{
			var d = (pDecl ?? "").ToUpperInvariant();
			if (d == "") return pNone;
			if (d.Contains("INT")) return BoFieldTypes.db_Numeric;
			if (d.Contains("DATE") || d.Contains("TIME")) return BoFieldTypes.db_Date;
			if (new[] { "NUM", "DEC", "REAL", "FLOA", "DOUB", "MONEY" }.Any(d.Contains)) return BoFieldTypes.db_Float;
			return d.Contains("TEXT") ? BoFieldTypes.db_Memo : BoFieldTypes.db_Alpha;
		}
		internal static string Str(object v) => v == null ? "" : v is DateTime t ? t.ToString(t.TimeOfDay.Ticks == 0 ? "yyyy-MM-dd" : "yyyy-MM-dd HH:mm:ss", Inv) : Convert.ToString(v, Inv);
		internal static DateTime? Date(object v)
		{
			if (v is DateTime t) return t;
			return DateTime.TryParseExact(Str(v), new[] { "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd", "yyyy-MM-dd HH:mm:ss.fff" }, Inv, DateTimeStyles.None, out t) ? t : (DateTime?)null;
		}
		// A table value as the DI gives it for a field of type pType.
		internal static object Value(object v, BoFieldTypes pType)
		{
			switch (pType)
			{
				case BoFieldTypes.db_Numeric:
					if (v is long l && (l > int.MaxValue || l < int.MinValue)) return l;
					return v is double || v is decimal ? Convert.ToDouble(v, Inv) : Try(() => To(typeof(int), v), v);
				case BoFieldTypes.db_Float: return Try(() => To(typeof(double), v), v);
				case BoFieldTypes.db_Date: return v == null ? NoDate : (object)Date(v) ?? v;
				default: return Str(v);
			}
		}
		static object Try(Func<object> f, object v) { try { return f(); } catch { return v; } }
		internal static object To(Type t, object v)
		{
			if (t.IsEnum) return EnumOf(t, v);
			if (t == typeof(string)) return Str(v);
			if (t == typeof(DateTime)) return Date(v) ?? NoDate;
			if (v == null || v is string s && s.Trim() == "") return Activator.CreateInstance(t);
			if (v is DateTime) v = Str(v);
			if (t == typeof(int) || t == typeof(long)) return Convert.ChangeType(Math.Round(Convert.ToDouble(v, Inv)), t, Inv);
			return Convert.ChangeType(v, t, Inv);
		}
		// Enum member from a table value: its [V] value, its name, or its number.
		internal static object EnumOf(Type t, object v)
		{
			var s = Str(v).Trim();
			foreach (var f in t.GetFields(BindingFlags.Public | BindingFlags.Static))
				if (string.Equals(f.GetCustomAttribute<V>()?.S, s, StringComparison.OrdinalIgnoreCase) || string.Equals(f.Name, s, StringComparison.OrdinalIgnoreCase)) return f.GetValue(null);
			if (double.TryParse(s, NumberStyles.Any, Inv, out var n)) return Enum.ToObject(t, (long)n);
			if (s == "") return Enum.ToObject(t, 0);
			throw new ArgumentException("Valeur '" + s + "' invalide pour " + t.Name);
		}
		// The table value of an enum member: its [V] value, or its number.
		internal static object Db(Enum e) => (object)e.GetType().GetField(e.ToString())?.GetCustomAttribute<V>()?.S ?? Convert.ToInt64(e);
		// A value as a SQLite parameter: "" and the empty date are NULL, dates are ISO text.
		internal static object Db(object v)
		{
			if (v is Enum e) v = Db(e);
			if (v == null || v is string s && s == "") return DBNull.Value;
			if (v is DateTime t) return t == NoDate || t == DateTime.MinValue ? DBNull.Value : (object)Str(t);
			if (v is bool b) return b ? "Y" : "N";
			if (v is decimal m) return (double)m;
			return v;
		}
		// Text of a value in the DI's XML: enum names, yyyyMMdd dates, invariant numbers.
		internal static string Xml(object v) => v is Enum ? v.ToString() : v is DateTime t ? (t == NoDate ? "" : t.ToString("yyyyMMdd", Inv)) : Str(v);
		internal static Type EnumType(string pName) => typeof(Conv).Assembly.GetType("SAPquadaTec." + pName.Replace("SAPquadaTec.", ""), false, true);
	}

	public interface IRecordset
	{
		Fields Fields { get; }
		bool EoF { get; }
		int RecordCount { get; }
		void DoQuery(string QueryStr);
		void MoveFirst();
		void MoveNext();
		string GetAsXML();
	}
	[CoClass(typeof(RecordsetClass))] public interface Recordset : IRecordset { }
	public class RecordsetClass : Recordset
	{
		internal CompanyClass C;
		List<object[]> rows = new List<object[]>();
		List<Col> cols = new List<Col>();
		int pos;
		static readonly Regex Top = new Regex(@"^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s+(\d+)\s+(.*?);?\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
		public Fields Fields { get; }
		string sql;
		public RecordsetClass() { Fields = new FieldsClass { Cols = () => cols, Get = i => pos < rows.Count ? rows[pos][i] : null, Tables = () => C.Tables(sql, cols) }; }
		public bool EoF => pos >= rows.Count;
		public int RecordCount => rows.Count;
		public void DoQuery(string QueryStr)
		{
			try { Run(Top.Replace(QueryStr, "$1$3 LIMIT $2")); }
			catch (Exception e) { rows = new List<object[]>(); cols = new List<Col>(); C.Err(-1, e.Message); throw new COMException(e.Message + " (" + QueryStr + ")", e); }
		}
		internal RecordsetClass Run(string pSql, params object[] pVals) { pos = 0; rows = C.Query(pSql, out var k, pVals); cols = k; sql = pSql; return this; }
		public void MoveFirst() => pos = 0;
		public void MoveNext() { if (pos < rows.Count) pos++; }
		// <Recordset><Fields> holds one empty element per column (written <Name/>), then one <Row> per row.
		public string GetAsXML()
		{
			var x = new XmlDocument();
			var r = x.AppendChild(x.CreateElement("Recordset"));
			var f = r.AppendChild(x.CreateElement("Fields"));
			foreach (var k in cols) f.AppendChild(x.CreateElement(XmlConvert.EncodeLocalName(k.Name)));
			var rs = r.AppendChild(x.CreateElement("Rows"));
			foreach (var a in rows)
			{
				var e = rs.AppendChild(x.CreateElement("Row"));
				for (int i = 0; i < cols.Count; i++) e.AppendChild(x.CreateElement(XmlConvert.EncodeLocalName(cols[i].Name))).InnerText = Conv.Xml(Conv.Value(a[i], cols[i].Type));
			}
			return x.OuterXml.Replace(" />", "/>");
		}
	}

	public interface IFields : IEnumerable
	{
		int Count { get; }
		Field Item(object Index);
	}
	public interface Fields : IFields { }
	public class FieldsClass : Fields
	{
		internal Func<List<Col>> Cols;
		internal Func<int, object> Get;
		internal Action<int, object> Set;
		internal Action Tables;
		public int Count => Cols().Count;
		public Field Item(object Index)
		{
			var l = Cols();
			int i = Index is string s ? l.FindIndex(k => string.Equals(k.Name, s, StringComparison.OrdinalIgnoreCase)) : Convert.ToInt32(Index);
			if (i < 0 || i >= l.Count) throw new ArgumentException("Champ introuvable : " + Index);
			return new FieldClass { F = this, I = i };
		}
		public IEnumerator GetEnumerator() { for (int i = 0; i < Count; i++) yield return Item(i); }
	}
	public interface IField
	{
		string Name { get; }
		BoFieldTypes Type { get; }
		object Value { get; set; }
		string LinkedTable { get; }
		string DefaultValue { get; }
		BoYesNoEnum IsNull { get; }
	}
	public interface Field : IField { }
	public class FieldClass : Field
	{
		internal FieldsClass F; internal int I;
		public string Name => F.Cols()[I].Name;
		public BoFieldTypes Type => F.Cols()[I].Type;
		public string LinkedTable { get { if (F.Cols()[I].Table == null) F.Tables(); return F.Cols()[I].Table; } }
		public string DefaultValue => F.Cols()[I].Default;
		public BoYesNoEnum IsNull => F.Get(I) == null ? BoYesNoEnum.tYES : BoYesNoEnum.tNO;
		public object Value
		{
			get => Conv.Value(F.Get(I), Type);
			set { if (F.Set == null) throw new NotSupportedException("Champ en lecture seule : " + Name); F.Set(I, value); }
		}
	}

	public interface ISBObob
	{
		Recordset GetLocalCurrency();
		/// <summary>
		/// SBObobClass ignores Quantity and Date and reads only the partner's price list, unlike
		/// the DI API, which applies special prices and discounts by quantity and date.
		/// </summary>
		Recordset GetItemPrice(string CardCode, string ItemCode, double Quantity, DateTime Date);
		Recordset GetSystemPermission(string UserName, string PermissionID);
		Recordset Format_MoneyToString(double Money, BoMoneyPrecisionTypes Precision);
		string ConvertEnumValueToValidValue(string EnumTypeName, int EnumValue);
		int ConvertValidValueToEnumValue(string EnumTypeName, string ValidValue);
	}
	public interface SBObob : ISBObob { }
	public class SBObobClass : SBObob
	{
		internal CompanyClass C;
		Recordset Rs(string pSql, params object[] pVals) => new RecordsetClass { C = C }.Run(pSql, pVals);
		public Recordset GetLocalCurrency() => Rs("SELECT \"MainCurncy\" FROM \"OADM\"");
		// Price of the business partner's price list (list 1 without one).
		public Recordset GetItemPrice(string CardCode, string ItemCode, double Quantity, DateTime Date) =>
			Rs("SELECT \"Price\",\"Currency\" FROM \"ITM1\" WHERE \"ItemCode\"=@p0 AND \"PriceList\"=COALESCE((SELECT \"ListNum\" FROM \"OCRD\" WHERE \"CardCode\"=@p1),1)", ItemCode, CardCode);
		// Full rights for a superuser, else the user's USR3 row, else none.
		public Recordset GetSystemPermission(string UserName, string PermissionID)
		{
			string p = Conv.Str(C.Scalar("SELECT CASE WHEN \"SUPERUSER\"='Y' THEN 'F' ELSE (SELECT \"Permission\" FROM \"USR3\" WHERE \"UserLink\"=\"OUSR\".\"USERID\" AND \"PermId\"=@p1) END FROM \"OUSR\" WHERE \"USER_CODE\"=@p0", UserName, PermissionID));
			return Rs("SELECT " + (int)Conv.EnumOf(typeof(BoPermission), p == "" ? "N" : p));
		}
		/// <summary>
		/// Precision is ignored here and the company's price decimals (PriceDec) are always used.
		/// The DI API takes the number of decimals from the precision type it is given.
		/// </summary>
		public Recordset Format_MoneyToString(double Money, BoMoneyPrecisionTypes Precision)
		{
			var d = C.Rows("SELECT \"PriceDec\",\"DecSep\",\"ThousSep\" FROM \"OADM\"").FirstOrDefault() ?? Conv.NewRow();
			var f = (NumberFormatInfo)Conv.Inv.NumberFormat.Clone();
			f.NumberDecimalSeparator = Conv.Str(Conv.V(d, "DecSep")) == "" ? "." : Conv.Str(Conv.V(d, "DecSep"));
			f.NumberGroupSeparator = Conv.Str(Conv.V(d, "ThousSep"));
			return Rs("SELECT @p0", Money.ToString("N" + (int)Conv.To(typeof(int), Conv.V(d, "PriceDec")), f));
		}
		public string ConvertEnumValueToValidValue(string EnumTypeName, int EnumValue) => Conv.Str(Conv.Db((Enum)Enum.ToObject(Conv.EnumType(EnumTypeName), EnumValue)));
		// Only a value the company tables hold converts (an enum member name is refused).
		public int ConvertValidValueToEnumValue(string EnumTypeName, string ValidValue)
		{
			var e = Enum.GetValues(Conv.EnumType(EnumTypeName)).Cast<Enum>().FirstOrDefault(v => string.Equals(Conv.Str(Conv.Db(v)), (ValidValue ?? "").Trim(), StringComparison.OrdinalIgnoreCase));
			if (e == null) throw new COMException("Valeur valide inconnue pour " + EnumTypeName + " : " + ValidValue);
			return Convert.ToInt32(e);
		}
	}

	public interface ICompanyService
	{
		object GetBusinessService(ServiceTypes pType);
		GeneralService GetGeneralService(string pName);
		AdminInfoData GetAdminInfo();
	}
	public interface CompanyService : ICompanyService { }
	public class CompanyServiceClass : CompanyService
	{
		internal CompanyClass C;
		public object GetBusinessService(ServiceTypes pType)
		{
			// Only SeriesService is served by this stub, while the DI API returns many other
			// business services.
			if (pType != ServiceTypes.SeriesService) throw new NotSupportedException("Service non géré : " + pType);
			return new SeriesServiceClass { C = C };
		}
		public GeneralService GetGeneralService(string pName) => new GeneralServiceClass(C, pName);
		/// <summary>
		/// The returned AdminInfoData carries only PriceAccuracy, a small part of the settings the
		/// DI API's admin info holds.
		/// </summary>
		public AdminInfoData GetAdminInfo() => new AdminInfoData { PriceAccuracy = (int)Conv.To(typeof(int), C.Scalar("SELECT \"PriceDec\" FROM \"OADM\"")) };
	}
	// What the callers read of the company's administration settings (OADM).
	public class AdminInfoData { public int PriceAccuracy { get; set; } }
}
