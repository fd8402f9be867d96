// Stand-in for the SAP Business One DI API metadata and services: user tables, fields and keys (created in the company file and
// recorded in OUTB, CUFD/UFD1, OUKD/UKD1), user objects (OUDO) and their general service, permissions (OUPT/UPT1), query categories
// (OQCN), user queries (OUQR), formatted searches (CSHS) and document series (ONNM/NNM1).
using System;
using System.Collections.Generic;
using System.Linq;

namespace SAPquadaTec
{
	public interface IUserTablesMD
	{
		string TableName { get; set; }
		string TableDescription { get; set; }
		BoUTBTableType TableType { get; set; }
		BoYesNoEnum Archivable { get; set; }
		bool GetByKey(string TableName);
		int Add();
		int Update();
		int Remove();
	}
	public interface UserTablesMD : IUserTablesMD { }
	public class UserTablesMDClass : BO, UserTablesMD
	{
		internal override string Tab => "OUTB";
		internal override string[] Key => new[] { "TableName" };
		public string TableName { get => G<string>(); set => P(value?.TrimStart('@')); }
		public string TableDescription { get => G<string>("Descr"); set => P(value, "Descr"); }
		public BoUTBTableType TableType { get => G<BoUTBTableType>("ObjectType"); set => P(value, "ObjectType"); }
		public BoYesNoEnum Archivable { get => G<BoYesNoEnum>(); set => P(value); }
		public bool GetByKey(string TableName) => Load(TableName.TrimStart('@'));
		// Columns by table type: 0 no object, 1 master data, 2 master data lines, 3 document, 4 document lines.
		static readonly string[] Layout =
		{
			"\"Code\" nvarchar(50) NOT NULL PRIMARY KEY, \"Name\" nvarchar(100)",
			"\"Code\" nvarchar(50) NOT NULL PRIMARY KEY, \"Name\" nvarchar(100), \"DocEntry\" int",
			"\"Code\" nvarchar(50) NOT NULL, \"LineId\" int NOT NULL, PRIMARY KEY (\"Code\",\"LineId\")",
			"\"DocEntry\" int NOT NULL PRIMARY KEY, \"DocNum\" int",
			"\"DocEntry\" int NOT NULL, \"LineId\" int NOT NULL, PRIMARY KEY (\"DocEntry\",\"LineId\")"
		};
		internal override void Before(bool pAdd)
		{
			if (!pAdd) return;
			if (TableName == "" || C.Cols("@" + TableName).Count > 0) throw new InvalidOperationException("Nom de table invalide ou déjà utilisé : " + TableName);
			P(C.Next(Tab, "TblNum"), "TblNum");
			if (G<string>("Archivable") == "") Archivable = BoYesNoEnum.tNO;
			// Only the key columns of Layout are created in this stub, whereas SAP Business One
			// also gives tables of an object type their system columns, such as Canceled, Object,
			// UserSign and the create and update dates.
			C.Exec("CREATE TABLE " + Q("@" + TableName) + " (" + Layout[Math.Min((int)TableType, 4)] + ")");
			C.Forget("@" + TableName);
		}
		internal override void Drop()
		{
			string t = "@" + TableName;
			C.Exec("DROP TABLE IF EXISTS " + Q(t));
			foreach (var s in new[] { "CUFD\" WHERE \"TableID", "UFD1\" WHERE \"TableID", "OUKD\" WHERE \"TableName", "UKD1\" WHERE \"TableName" })
				C.Exec("DELETE FROM \"" + s + "\" IN (@p0,@p1)", t, TableName);
			C.Forget(t);
		}
	}

	public interface IUserFieldsMD
	{
		string TableName { get; set; }
		string Name { get; set; }
		string Description { get; set; }
		BoFieldTypes Type { get; set; }
		BoFldSubTypes SubType { get; set; }
		int Size { get; set; }
		int EditSize { get; set; }
		string DefaultValue { get; set; }
		BoYesNoEnum Mandatory { get; set; }
		string LinkedTable { get; set; }
		string LinkedUDO { get; set; }
		ValidValuesMD ValidValues { get; }
		bool GetByKey(string TableName, int FieldID);
		int Add();
		int Update();
		int Remove();
	}
	public interface UserFieldsMD : IUserFieldsMD { }
	// Add puts the column U_<Name> on the table (a user table may be named with or without its "@").
	public class UserFieldsMDClass : BO, UserFieldsMD
	{
		internal override string Tab => "CUFD";
		internal override string[] Key => new[] { "TableID", "FieldID" };
		public UserFieldsMDClass() { ValidValues = Sub<ValidValuesMDClass>(); }
		public string TableName { get => G<string>("TableID"); set => P(value, "TableID"); }
		public string Name { get => G<string>("AliasID"); set => P(value, "AliasID"); }
		public string Description { get => G<string>("Descr"); set => P(value, "Descr"); }
		public BoFieldTypes Type { get => G<BoFieldTypes>("TypeID"); set => P(value, "TypeID"); }
		public BoFldSubTypes SubType { get => G<BoFldSubTypes>("EditType"); set => P(value, "EditType"); }
		public int Size { get => G<int>("SizeID"); set => P(value, "SizeID"); }
		public int EditSize { get => G<int>(); set => P(value); }
		public string DefaultValue { get => G<string>("Dflt"); set => P(value, "Dflt"); }
		public BoYesNoEnum Mandatory { get => G<BoYesNoEnum>("NotNull"); set => P(value, "NotNull"); }
		public string LinkedTable { get => G<string>("RTable"); set => P(value, "RTable"); }
		public string LinkedUDO { get => G<string>("RelUDO"); set => P(value, "RelUDO"); }
		public ValidValuesMD ValidValues { get; }
		public bool GetByKey(string TableName, int FieldID) => Load(Real(C, TableName), FieldID);
		internal static string Real(CompanyClass c, string t) => c.Cols(t).Count == 0 && c.Cols("@" + t).Count > 0 ? "@" + t : t;
		internal override void Before(bool pAdd)
		{
			// Unlike SAP Business One, which refuses to add a mandatory field without a default
			// value, this stub does not check for one.
			if (!pAdd) return;
			string t = Real(C, TableName), u = "U_" + Name;
			if (C.Cols(t).Count == 0) throw new InvalidOperationException("Table introuvable : " + TableName);
			if (Name == "" || C.Cols(t).Any(k => string.Equals(k.Name, u, StringComparison.OrdinalIgnoreCase))) throw new InvalidOperationException("Champ invalide ou déjà existant : " + t + "." + u);
			TableName = t;
			P(C.Scalar("SELECT COALESCE(MAX(\"FieldID\")+1,0) FROM \"CUFD\" WHERE \"TableID\"=@p0", t), "FieldID"); // numbered from 0 in each table
			if (EditSize == 0) EditSize = Size;
			foreach (var c in new[] { "TypeID", "EditType", "NotNull" }) if (!D.ContainsKey(c)) P(c == "TypeID" ? (object)Type : c == "EditType" ? (object)SubType : Mandatory, c);
			// A db_Date field becomes datetime here whatever its SubType, while SAP Business One
			// stores an st_Time field as a whole number of hours and minutes.
			string decl = Type == BoFieldTypes.db_Alpha ? "nvarchar(" + Math.Max(Size, 1) + ")" : Type == BoFieldTypes.db_Memo ? "ntext" : Type == BoFieldTypes.db_Numeric ? "int" : Type == BoFieldTypes.db_Float ? "numeric(19,6)" : "datetime";
			C.Exec("ALTER TABLE " + Q(t) + " ADD COLUMN " + Q(u) + " " + decl + (DefaultValue == "" ? "" : " DEFAULT '" + DefaultValue.Replace("'", "''") + "'"));
			C.Forget(t);
		}
		internal override void Drop() { C.Exec("ALTER TABLE " + Q(TableName) + " DROP COLUMN " + Q("U_" + Name)); C.Forget(TableName); }
	}
	public interface IValidValuesMD
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		string Value { get; set; }
		string Description { get; set; }
	}
	public interface ValidValuesMD : IValidValuesMD { }
	public class ValidValuesMDClass : Lines, ValidValuesMD
	{
		internal override string Tab => "UFD1";
		internal override string[] Fk => new[] { "TableID", "FieldID" };
		internal override string Num => "IndexID";
		public string Value { get => G<string>("FldValue"); set => P(value, "FldValue"); }
		public string Description { get => G<string>("Descr"); set => P(value, "Descr"); }
	}

	public interface IUserKeysMD
	{
		string TableName { get; set; }
		string KeyName { get; set; }
		BoYesNoEnum Unique { get; set; }
		UserKeysMD_Elements Elements { get; }
		int Add();
	}
	public interface UserKeysMD : IUserKeysMD { }
	// Add creates the index <table>_<KeyName> on the user columns of its elements.
	public class UserKeysMDClass : BO, UserKeysMD
	{
		internal override string Tab => "OUKD";
		internal override string[] Key => new[] { "TableName", "KeyId" };
		public UserKeysMDClass() { Elements = Sub<UserKeysMD_ElementsClass>(); }
		public string TableName { get => G<string>(); set => P(value); }
		public string KeyName { get => G<string>(); set => P(value); }
		public BoYesNoEnum Unique { get => G<BoYesNoEnum>("UniqueKey"); set => P(value, "UniqueKey"); }
		public UserKeysMD_Elements Elements { get; }
		internal override void Before(bool pAdd)
		{
			if (!pAdd) return;
			string t = TableName.StartsWith("@") ? TableName : "@" + TableName;
			if (C.Cols(t).Count == 0) t = TableName;
			if (KeyName == "" || C.Scalar("SELECT 1 FROM \"OUKD\" WHERE \"TableName\"=@p0 AND \"KeyName\"=@p1", TableName, KeyName) != null) throw new InvalidOperationException("Index invalide ou déjà existant : " + KeyName);
			P(C.Next(Tab, "KeyId", " WHERE \"TableName\"=@p0", TableName), "KeyId");
			if (G<string>("UniqueKey") == "") Unique = BoYesNoEnum.tNO;
			var c = ((Lines)Elements).Rows.Where(r => !Empty(r)).Select(r => Conv.Str(r["ColAlias"])).Select(a => a.StartsWith("U_", StringComparison.OrdinalIgnoreCase) ? a : "U_" + a).ToList();
			var x = c.FirstOrDefault(a => !C.Cols(t).Any(k => string.Equals(k.Name, a, StringComparison.OrdinalIgnoreCase)));
			if (x != null) throw new InvalidOperationException("Champ introuvable : " + t + "." + x);
			C.Exec("CREATE " + (Unique == BoYesNoEnum.tYES ? "UNIQUE " : "") + "INDEX " + Q(t + "_" + KeyName) + " ON " + Q(t) + " (" + string.Join(",", c.Select(a => Q(a))) + ")");
		}
	}
	public interface IUserKeysMD_Elements
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		string ColumnAlias { get; set; }
	}
	public interface UserKeysMD_Elements : IUserKeysMD_Elements { }
	public class UserKeysMD_ElementsClass : Lines, UserKeysMD_Elements
	{
		internal override string Tab => "UKD1";
		internal override string[] Fk => new[] { "TableName", "KeyId" };
		internal override string Num => "SubKeyId";
		public string ColumnAlias { get => G<string>("ColAlias"); set => P(value, "ColAlias"); }
	}

	public interface IUserObjectsMD
	{
		string Code { get; set; }
		string Name { get; set; }
		string TableName { get; set; }
		bool GetByKey(string Code);
		int Add();
	}
	public interface UserObjectsMD : IUserObjectsMD { }
	/// <summary>
	/// Without a Before override, Add here only writes the OUDO row; unlike SAP Business One, it
	/// does not check that the table exists and has an object type, and it registers no child
	/// tables.
	/// </summary>
	public class UserObjectsMDClass : BO, UserObjectsMD
	{
		internal override string Tab => "OUDO";
		internal override string[] Key => new[] { "Code" };
		public string Code { get => G<string>(); set => P(value); }
		public string Name { get => G<string>(); set => P(value); }
		public string TableName { get => G<string>(); set => P(value?.TrimStart('@')); }
		public bool GetByKey(string Code) => Load(Code);
	}

	public interface IUserPermissionTree
	{
		string PermissionID { get; set; }
		string Name { get; set; }
		string ParentID { get; set; }
		BoUPTOptions Options { get; set; }
		UserPermissionForms UserPermissionForms { get; }
		bool GetByKey(string PermissionID);
		int Add();
		int Update();
		int Remove();
	}
	public interface UserPermissionTree : IUserPermissionTree { }
	public class UserPermissionTreeClass : BO, UserPermissionTree
	{
		internal override string Tab => "OUPT";
		internal override string[] Key => new[] { "AbsId" };
		public UserPermissionTreeClass() { UserPermissionForms = Sub<UserPermissionFormsClass>(); }
		public string PermissionID { get => G<string>("AbsId"); set => P(value, "AbsId"); }
		public string Name { get => G<string>(); set => P(value); }
		public string ParentID { get => G<string>("ParentId"); set => P(value, "ParentId"); }
		public BoUPTOptions Options { get => G<BoUPTOptions>(); set => P(value); }
		public UserPermissionForms UserPermissionForms { get; }
		public bool GetByKey(string PermissionID) => Load(PermissionID);
	}
	public interface IUserPermissionForms { string FormType { get; set; } }
	public interface UserPermissionForms : IUserPermissionForms { }
	public class UserPermissionFormsClass : Lines, UserPermissionForms
	{
		internal override string Tab => "UPT1";
		internal override string[] Fk => new[] { "PermId" };
		public string FormType { get => G<string>(); set => P(value); }
	}

	public interface IQueryCategories
	{
		string Name { get; set; }
		int Add();
	}
	public interface QueryCategories : IQueryCategories { }
	public class QueryCategoriesClass : BO, QueryCategories
	{
		internal override string Tab => "OQCN";
		internal override string[] Key => new[] { "CategoryId" };
		public string Name { get => G<string>("CatName"); set => P(value, "CatName"); }
		internal override void Before(bool pAdd) { if (pAdd) P(C.Next(Tab, "CategoryId"), "CategoryId"); }
	}
	public interface IUserQueries
	{
		string Query { get; set; }
		int QueryCategory { get; set; }
		string QueryDescription { get; set; }
		bool GetByKey(int InternalKey, int QueryCategory);
		int Add();
		int Update();
	}
	public interface UserQueries : IUserQueries { }
	public class UserQueriesClass : BO, UserQueries
	{
		internal override string Tab => "OUQR";
		internal override string[] Key => new[] { "IntrnalKey", "QCategory" };
		public string Query { get => G<string>("QString"); set => P(value, "QString"); }
		public int QueryCategory { get => G<int>("QCategory"); set => P(value, "QCategory"); }
		public string QueryDescription { get => G<string>("QName"); set => P(value, "QName"); }
		public bool GetByKey(int InternalKey, int QueryCategory) => Load(InternalKey, QueryCategory);
		internal override void Before(bool pAdd) { if (pAdd) P(C.Next(Tab, "IntrnalKey"), "IntrnalKey"); }
	}
	// FormattedSearches is declared in SAPquadaTec/src (its COM class FormattedSearchesClass can't run here); this is the managed one.
	public class FormattedSearchesRow : BO, FormattedSearches
	{
		internal override string Tab => "CSHS";
		internal override string[] Key => new[] { "IndexID" };
		public BoFormattedSearchActionEnum Action { get => G<BoFormattedSearchActionEnum>(); set => P(value); }
		public string FormID { get => G<string>(); set => P(value); }
		public string ItemID { get => G<string>(); set => P(value); }
		public string ColumnID { get => G<string>("ColID"); set => P(value, "ColID"); }
		public int QueryID { get => G<int>("QueryId"); set => P(value, "QueryId"); }
		public BoYesNoEnum ByField { get => G<BoYesNoEnum>(); set => P(value); }
		public BoYesNoEnum Refresh { get => G<BoYesNoEnum>(); set => P(value); }
		public string FieldID { get => G<string>(); set => P(value); }
		public bool GetByKey(int Index) => Load(Index);
		internal override void Before(bool pAdd) { if (pAdd) P(C.Next(Tab, "IndexID"), "IndexID"); if (ColumnID == "") ColumnID = "-1"; }
	}

	public interface ISeriesService
	{
		object GetDataInterface(SeriesServiceDataInterfaces pInterface);
		Series GetDefaultSeries(DocumentTypeParams pParams);
	}
	public interface SeriesService : ISeriesService { }
	public class SeriesServiceClass : SeriesService
	{
		internal CompanyClass C;
		public object GetDataInterface(SeriesServiceDataInterfaces pInterface) => pInterface == SeriesServiceDataInterfaces.ssdiSeries ? (object)new SeriesClass() : new DocumentTypeParamsClass();
		// The object's default series in ONNM, else its first series in NNM1.
		public Series GetDefaultSeries(DocumentTypeParams pParams) => new SeriesClass
		{ Series = (int)Conv.To(typeof(int), C.Scalar("SELECT COALESCE((SELECT \"DfltSeries\" FROM \"ONNM\" WHERE \"ObjectCode\"=@p0),(SELECT MIN(\"Series\") FROM \"NNM1\" WHERE \"ObjectCode\"=@p0))", pParams.Document)) };
	}
	public interface ISeries { int Series { get; set; } }
	public interface Series : ISeries { }
	public class SeriesClass : Series { public int Series { get; set; } }
	public interface IDocumentTypeParams { string Document { get; set; } }
	public interface DocumentTypeParams : IDocumentTypeParams { }
	public class DocumentTypeParamsClass : DocumentTypeParams { public string Document { get; set; } }

	public interface IGeneralService
	{
		object GetDataInterface(GeneralServiceDataInterfaces pInterface);
		void Add(GeneralData pData);
	}
	public interface GeneralService : IGeneralService { }
	// The general service of a user object: its row goes to "@<TableName of OUDO>", its children to "@<child name>".
	public class GeneralServiceClass : GeneralService
	{
		readonly CompanyClass C; readonly string T;
		internal GeneralServiceClass(CompanyClass c, string pCode)
		{
			C = c;
			T = Conv.Str(c.Scalar("SELECT \"TableName\" FROM \"OUDO\" WHERE \"Code\"=@p0", pCode));
			if (T == "") throw new ArgumentException("Objet utilisateur introuvable : " + pCode);
		}
		/// <summary>
		/// The interface asked for is ignored, so every value gives a GeneralData bound to the
		/// object's table; the DI API gives a GeneralDataParams for gsGeneralDataParams.
		/// </summary>
		public object GetDataInterface(GeneralServiceDataInterfaces pInterface) => new GeneralDataClass { C = C, T = "@" + T };
		/// <summary>
		/// Add returns nothing in this stub, unlike the DI API's Add, which returns the
		/// GeneralDataParams holding the new object's key.
		/// </summary>
		public void Add(GeneralData pData)
		{
			var d = (GeneralDataClass)pData;
			C.Tx(() =>
			{
				bool doc = C.Cols(d.T).Any(k => k.Name == "DocEntry") && !C.Cols(d.T).Any(k => k.Name == "Code");
				if (doc && !d.D.ContainsKey("DocEntry")) d.D["DocEntry"] = C.Next(d.T, "DocEntry");
				C.Write(d.T, d.D, new string[0], true);
				foreach (var c in d.Kids)
					for (int i = 0; i < c.Value.Count; i++)
					{
						var r = c.Value[i].D;
						r[doc ? "DocEntry" : "Code"] = d.D[doc ? "DocEntry" : "Code"]; r["LineId"] = i + 1;
						C.Write("@" + c.Key, r, new string[0], true);
					}
			});
		}
	}
	public interface IGeneralData
	{
		void SetProperty(string Name, object Value);
		object GetProperty(string Name);
		GeneralDataCollection Child(string Name);
	}
	public interface GeneralData : IGeneralData { }
	public class GeneralDataClass : GeneralData
	{
		internal CompanyClass C; internal string T;
		internal readonly Dictionary<string, object> D = Conv.NewRow();
		internal readonly Dictionary<string, GeneralDataCollectionClass> Kids = new Dictionary<string, GeneralDataCollectionClass>(StringComparer.OrdinalIgnoreCase);
		public void SetProperty(string Name, object Value) => D[Name] = Value is Enum e ? Conv.Db(e) : Value;
		public object GetProperty(string Name) => Conv.V(D, Name);
		public GeneralDataCollection Child(string Name) => Kids.TryGetValue(Name, out var k) ? k : Kids[Name] = new GeneralDataCollectionClass { C = C, T = "@" + Name };
	}
	public interface IGeneralDataCollection
	{
		int Count { get; }
		GeneralData Add();
	}
	public interface GeneralDataCollection : IGeneralDataCollection { }
	public class GeneralDataCollectionClass : List<GeneralDataClass>, GeneralDataCollection
	{
		internal CompanyClass C; internal string T;
		public new GeneralData Add() { var g = new GeneralDataClass { C = C, T = T }; base.Add(g); return g; }
	}
}
