// Stand-in for the SAP Business One DI API business objects: the shared row object over a company table (header row, line
// collections, user fields, browser, XML in the /BOM/BO/<Object>/row shape with one element per property of I<Object>).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Xml;

namespace SAPquadaTec
{
	// Rows of one table, with a current row whose columns the properties read and write.
	public abstract class Rw
	{
		internal CompanyClass C;
		internal List<Dictionary<string, object>> Rows = new List<Dictionary<string, object>> { Conv.NewRow() };
		internal int Cur;
		Dictionary<string, object> spare;
		internal Dictionary<string, object> D => Cur < Rows.Count ? Rows[Cur] : spare ?? (spare = Conv.NewRow());
		internal abstract string Tab { get; }
		protected T G<T>([CallerMemberName] string c = null) => (T)Conv.To(typeof(T), Conv.V(D, c));
		protected void P(object v, [CallerMemberName] string c = null) => D[c] = v is Enum e ? Conv.Db(e) : v;
		internal List<Col> Udf() => C.Cols(Tab).Where(k => k.Name.StartsWith("U_", StringComparison.OrdinalIgnoreCase)).ToList();
		UserFields uf;
		public UserFields UserFields => uf ?? (uf = new UserFieldsClass
		{ Fields = new FieldsClass { Cols = Udf, Get = i => Conv.V(D, Udf()[i].Name), Set = (i, v) => D[Udf()[i].Name] = v } });
		// The DI interface pair of this class (X and IX).
		internal Type X => GetType().GetInterfaces().First(i => i.GetInterface("I" + i.Name) != null);
		internal Type IX => X.GetInterface("I" + X.Name);
		internal static bool Plain(Type t) => t.IsEnum || t.IsPrimitive || t == typeof(string) || t == typeof(DateTime);
		internal static bool Empty(Dictionary<string, object> r) => !r.Values.Any(v => v != null && !(v is string s && s == ""));
	}

	// A line collection of a business object: the rows of a table whose Fk columns hold the parent's key.
	public abstract class Lines : Rw
	{
		internal BO Up;
		internal abstract string[] Fk { get; }
		internal virtual string Num => null;
		internal virtual int First => 0;
		// A collection read with no row holds one empty line to fill, unless it says otherwise.
		internal virtual bool OneEmptyLine => true;
		internal virtual string Order => Num ?? "rowid";
		internal bool Here => C.Cols(Tab).Count > 0;
		public int Count => Rows.Count;
		public void SetCurrentLine(int LineNum)
		{
			if (LineNum < 0 || LineNum >= Rows.Count) throw new ArgumentOutOfRangeException(nameof(LineNum), "Ligne " + LineNum + " inexistante");
			Cur = LineNum;
		}
		public void Add() { Rows.Add(Conv.NewRow()); Cur = Rows.Count - 1; }
		public void Delete() { Rows.RemoveAt(Cur); if (Rows.Count == 0) Rows.Add(Conv.NewRow()); Cur = Math.Min(Cur, Rows.Count - 1); }
		internal object[] Keys => Up.Key.Select(k => Conv.V(Up.D, k)).ToArray();
		internal virtual void Load()
		{
			Cur = 0;
			Rows = Here ? C.Rows("SELECT * FROM " + CompanyClass.Q(Tab) + CompanyClass.Where(Fk, 0) + " ORDER BY " + CompanyClass.Q(Order), Keys) : new List<Dictionary<string, object>>();
			if (Rows.Count == 0 && OneEmptyLine) Rows.Add(Conv.NewRow());
		}
		internal virtual void Save()
		{
			if (!Here) return;
			var k = Keys;
			C.Exec("DELETE FROM " + CompanyClass.Q(Tab) + CompanyClass.Where(Fk, 0), k);
			long n = Num == null ? 0 : Rows.Where(r => Conv.V(r, Num) != null).Select(r => (long)Conv.To(typeof(long), r[Num])).DefaultIfEmpty(First - 1).Max() + 1;
			foreach (var r in Rows.Where(r => !Empty(r)))
			{
				for (int i = 0; i < Fk.Length; i++) r[Fk[i]] = k[i];
				if (Num != null && Conv.V(r, Num) == null) r[Num] = n++;
				Fill(r);
				C.Write(Tab, r, Fk, true);
			}
		}
		internal virtual void Fill(Dictionary<string, object> r) { }
	}

	// A business object: one row of its header table and its line collections.
	public abstract class BO : Rw
	{
		internal BoObjectTypes Type;
		internal abstract string[] Key { get; }
		internal readonly List<Lines> Subs = new List<Lines>();
		DataBrowser br;
		public DataBrowser Browser => br ?? (br = new DataBrowserClass { O = this });
		protected L Sub<L>() where L : Lines, new() { var l = new L { Up = this }; Subs.Add(l); return l; }
		internal virtual void Init(CompanyClass c, BoObjectTypes t) { C = c; Type = t; foreach (var l in Subs) l.C = c; }
		internal bool Load(params object[] pKey)
		{
			C.Err(0, "");
			var r = C.Rows("SELECT * FROM " + CompanyClass.Q(Tab) + CompanyClass.Where(Key, 0), pKey);
			if (r.Count == 0) { C.Err(-2, "Enregistrement introuvable : " + Tab + " " + string.Join(", ", pKey)); return false; }
			Rows = r.Take(1).ToList(); Cur = 0;
			foreach (var l in Subs) l.Load();
			return true;
		}
		public int Add() => Save(true);
		public int Update() => Save(false);
		internal virtual int Save(bool pAdd)
		{
			C.Err(0, "");
			try
			{
				C.Tx(() =>
				{
					Before(pAdd);
					if (Key.Any(k => Conv.Str(Conv.V(D, k)) == "")) throw new InvalidOperationException("Clé manquante : " + string.Join(", ", Key));
					if (!pAdd && C.Scalar("SELECT 1 FROM " + CompanyClass.Q(Tab) + CompanyClass.Where(Key, 0), Key.Select(k => D[k]).ToArray()) == null)
						throw new InvalidOperationException("Enregistrement introuvable : " + Tab);
					C.Write(Tab, D, Key, pAdd);
					foreach (var l in Subs) l.Save();
				});
				C.NewKey = Conv.Str(D[Key[0]]);
				return 0;
			}
			catch (Exception e) { return C.Err(-1, e.Message); }
		}
		internal virtual void Before(bool pAdd) { }
		public int Remove()
		{
			C.Err(0, "");
			try { C.Tx(() => { foreach (var l in Subs.Where(l => l.Here)) C.Exec("DELETE FROM " + Q(l.Tab) + CompanyClass.Where(l.Fk, 0), l.Keys); C.Exec("DELETE FROM " + Q(Tab) + CompanyClass.Where(Key, 0), Key.Select(k => D[k]).ToArray()); Drop(); }); return 0; }
			catch (Exception e) { return C.Err(-1, e.Message); }
		}
		internal virtual void Drop() { }
		internal static string Q(string n) => CompanyClass.Q(n);

		public string GetAsXML()
		{
			var x = new XmlDocument();
			var bo = x.AppendChild(x.CreateElement("BOM")).AppendChild(x.CreateElement("BO"));
			bo.AppendChild(x.CreateElement("AdmInfo")).AppendChild(x.CreateElement("Object")).InnerText = ((int)Type).ToString();
			Out(bo, this);
			foreach (var p in IX.GetProperties().Where(p => p.Name != "UserFields" && p.Name != "Browser"))
				if (p.GetValue(this) is Lines l) Out(bo, l);
			return x.OuterXml;
		}
		public void SaveXML(ref string FileName) => File.WriteAllText(FileName, GetAsXML());
		static void Out(XmlNode pBo, Rw o)
		{
			var d = pBo.OwnerDocument;
			var c = pBo.AppendChild(d.CreateElement(o.X.Name));
			int keep = o.Cur;
			for (o.Cur = 0; o.Cur < o.Rows.Count; o.Cur++)
			{
				var r = c.AppendChild(d.CreateElement("row"));
				foreach (var p in o.IX.GetProperties().Where(p => Plain(p.PropertyType) && p.CanRead && p.GetIndexParameters().Length == 0))
					r.AppendChild(d.CreateElement(p.Name)).InnerText = Conv.Xml(p.GetValue(o));
				foreach (var k in o.Udf()) r.AppendChild(d.CreateElement(k.Name)).InnerText = Conv.Xml(Conv.Value(Conv.V(o.D, k.Name), k.Type));
			}
			o.Cur = keep;
		}
		internal void ReadXml(XmlDocument x, int pIndex)
		{
			var bo = x.SelectNodes("/BOM/BO")[pIndex] ?? x.SelectSingleNode("/BOM/BO");
			In(bo, this);
			foreach (var p in IX.GetProperties().Where(p => p.Name != "UserFields" && p.Name != "Browser"))
				if (p.GetValue(this) is Lines l) In(bo, l);
		}
		internal static XmlDocument Parse(string pXml)
		{
			var x = new XmlDocument();
			if (pXml.TrimStart().StartsWith("<")) x.LoadXml(pXml); else x.Load(pXml);
			return x;
		}
		void In(XmlNode pBo, Rw o)
		{
			var rows = pBo.SelectNodes(o.X.Name + "/row");
			for (int i = 0; i < rows.Count; i++)
			{
				if (o is Lines l) { if (i < l.Count) l.Cur = i; else l.Add(); }
				var udf = o.Udf();
				foreach (XmlElement e in rows[i].ChildNodes.OfType<XmlElement>())
				{
					var k = udf.FirstOrDefault(u => string.Equals(u.Name, e.Name, StringComparison.OrdinalIgnoreCase));
					var p = o.IX.GetProperty(e.Name);
					if (k != null) o.D[k.Name] = e.InnerText == "" ? null : Conv.Value(e.InnerText, k.Type);
					else if (p != null && Plain(p.PropertyType) && p.CanWrite) p.SetValue(o, e.InnerText == "" && p.PropertyType != typeof(string) ? Conv.To(p.PropertyType, null) : Conv.To(p.PropertyType, e.InnerText));
					else if (o == this && Key.Contains(e.Name, StringComparer.OrdinalIgnoreCase) && e.InnerText != "") D[e.Name] = e.InnerText;
				}
			}
			o.Cur = 0;
		}
		// Loads the object named by the key in the XML, applies the XML and saves it.
		public int UpdateFromXML(string XmlString)
		{
			// Through Parse, this stub also accepts a file path here, since any text not starting
			// with "<" is loaded as a path, whereas the DI API's UpdateFromXML takes the XML text
			// itself.
			var x = Parse(XmlString);
			var k = Key.Select(n => x.SelectSingleNode("/BOM/BO/" + X.Name + "/row/" + n)?.InnerText).ToArray();
			if (k.Any(v => v == null) || !Load(k)) return C.Err(-2, "Enregistrement introuvable pour la mise à jour XML");
			ReadXml(x, 0);
			return Update();
		}
		// Loads the object keyed by the current row of a recordset (the key column by name, else the first column).
		internal void Pull(RecordsetClass rs)
		{
			if (rs.EoF) return;
			Load(Key.Select((k, i) => { try { return rs.Fields.Item(k).Value; } catch (ArgumentException) { return rs.Fields.Item(i).Value; } }).ToArray());
		}
	}

	public interface IDataBrowser
	{
		Recordset Recordset { get; set; }
		bool EoF { get; }
		int RecordCount { get; }
		void MoveFirst();
		void MoveNext();
		void ReadXml(string FileName, int Index);
	}
	public interface DataBrowser : IDataBrowser { }
	public class DataBrowserClass : DataBrowser
	{
		internal BO O;
		RecordsetClass rs;
		public Recordset Recordset { get => rs; set { rs = (RecordsetClass)value; O.Pull(rs); } }
		public bool EoF => rs == null || rs.EoF;
		public int RecordCount => rs?.RecordCount ?? 0;
		public void MoveFirst() { rs.MoveFirst(); O.Pull(rs); }
		public void MoveNext() { rs.MoveNext(); O.Pull(rs); }
		/// <summary>
		/// Parse reads text that starts with "&lt;" as the XML itself and any other text as a file
		/// path, so this stub accepts an XML string as well as the file name that the DI API's
		/// DataBrowser.ReadXml expects.
		/// </summary>
		public void ReadXml(string FileName, int Index) => O.ReadXml(BO.Parse(FileName), Index);
	}

	public interface IUserFields { Fields Fields { get; } }
	public interface UserFields : IUserFields { }
	public class UserFieldsClass : UserFields { public Fields Fields { get; internal set; } }
}
