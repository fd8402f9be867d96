// Stand-in for the SAP Business One DI API business objects the callers use: items and prices (OITM/ITM1), documents (O<xxx>/<xxx>1,
// <xxx>10, <xxx>12), bills of materials (OITT/ITT1), business partners (OCRD, CRD1, OCPR, OCRB, OSPG), service contracts (OCTR/CTR1),
// equipment cards (OINS) and user-table rows ("@NAME"). Properties map to the columns named in their accessors (else their own name).
using System;
using System.Collections.Generic;
using System.Linq;

namespace SAPquadaTec
{
	public interface IItems
	{
		string ItemCode { get; set; }
		string ItemName { get; set; }
		Items_Prices PriceList { get; }
		UserFields UserFields { get; }
		DataBrowser Browser { get; }
		bool GetByKey(string ItemCode);
		int Add();
		int Update();
		string GetAsXML();
	}
	public interface Items : IItems { }
	public class ItemsClass : BO, Items
	{
		internal override string Tab => "OITM";
		internal override string[] Key => new[] { "ItemCode" };
		public ItemsClass() { PriceList = Sub<Items_PricesClass>(); }
		public string ItemCode { get => G<string>(); set => P(value); }
		public string ItemName { get => G<string>(); set => P(value); }
		public Items_Prices PriceList { get; }
		public bool GetByKey(string ItemCode) => Load(ItemCode);
		internal override void Init(CompanyClass c, BoObjectTypes t) { base.Init(c, t); ((Items_PricesClass)PriceList).Load(); }
	}
	public interface IItems_Prices
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		int PriceList { get; set; }
		double Price { get; set; }
		string Currency { get; set; }
	}
	public interface Items_Prices : IItems_Prices { }
	// One row per price list of OPLN, as the company keeps them.
	public class Items_PricesClass : Lines, Items_Prices
	{
		internal override string Tab => "ITM1";
		internal override string[] Fk => new[] { "ItemCode" };
		internal override string Order => "PriceList";
		internal override bool OneEmptyLine => false;
		internal override void Load()
		{
			base.Load();
			foreach (var n in C.Rows("SELECT \"ListNum\" FROM \"OPLN\" ORDER BY \"ListNum\"").Select(r => r["ListNum"]))
				if (!Rows.Any(r => Conv.Str(Conv.V(r, "PriceList")) == Conv.Str(n))) { var r = Conv.NewRow(); r["PriceList"] = n; Rows.Add(r); }
			Rows = Rows.OrderBy(r => (long)Conv.To(typeof(long), r["PriceList"])).ToList();
			if (Rows.Count == 0) Rows.Add(Conv.NewRow());
		}
		public int PriceList { get => G<int>(); set => P(value); }
		public double Price { get => G<double>(); set => P(value); }
		public string Currency { get => G<string>(); set => P(value); }
	}

	public interface IDocuments
	{
		int DocEntry { get; }
		int DocNum { get; set; }
		BoObjectTypes DocObjectCode { get; }
		string CardCode { get; set; }
		string CardName { get; set; }
		DateTime DocDate { get; set; }
		DateTime DocDueDate { get; set; }
		DateTime TaxDate { get; set; }
		string Address { get; set; }
		string Address2 { get; set; }
		string ShipToCode { get; set; }
		int Series { get; set; }
		int AttachmentEntry { get; set; }
		double DiscountPercent { get; set; }
		BoYesNoEnum ReserveInvoice { get; set; }
		string Comments { get; set; }
		int SalesPersonCode { get; set; }
		BoDocumentSubType DocumentSubType { get; set; }
		BoDocWhsUpdateTypes WareHouseUpdateType { get; set; }
		int NumberOfInstallments { get; set; }
		BoYesNoEnum HandWritten { get; set; }
		Document_Lines Lines { get; }
		Document_SpecialLines SpecialLines { get; }
		AddressExtension AddressExtension { get; }
		TaxExtension TaxExtension { get; }
		UserFields UserFields { get; }
		DataBrowser Browser { get; }
		bool GetByKey(int DocEntry);
		int Add();
		int Update();
		int Cancel();
		string GetAsXML();
		void SaveXML(ref string FileName);
		int UpdateFromXML(string XmlString);
	}
	public interface Documents : IDocuments { }
	// Header table O<xxx>, lines <xxx>1, special lines <xxx>10, address and tax extension <xxx>12.
	public class DocumentsClass : BO, Documents
	{
		internal static readonly Dictionary<BoObjectTypes, string> Tabs = new Dictionary<BoObjectTypes, string>
		{
			[BoObjectTypes.oQuotations] = "QUT", [BoObjectTypes.oOrders] = "RDR", [BoObjectTypes.oDeliveryNotes] = "DLN", [BoObjectTypes.oReturns] = "RDN",
			[BoObjectTypes.oInvoices] = "INV", [BoObjectTypes.oCreditNotes] = "RIN", [BoObjectTypes.oPurchaseQuotations] = "PQT", [BoObjectTypes.oPurchaseOrders] = "POR",
			[BoObjectTypes.oPurchaseDeliveryNotes] = "PDN", [BoObjectTypes.oPurchaseInvoices] = "PCH", [BoObjectTypes.oPurchaseReturns] = "RPD",
			[BoObjectTypes.oPurchaseCreditNotes] = "RPC", [BoObjectTypes.oInventoryGenExit] = "IGE", [BoObjectTypes.oInventoryGenEntry] = "IGN", [BoObjectTypes.oDrafts] = "DRF"
		};
		internal string Code => Tabs[Type];
		internal override string Tab => "O" + Code;
		internal override string[] Key => new[] { "DocEntry" };
		public DocumentsClass()
		{
			Lines = Sub<Document_LinesClass>(); SpecialLines = Sub<Document_SpecialLinesClass>();
			var x = Sub<AddressExtensionClass>(); AddressExtension = x; TaxExtension = new TaxExtensionClass { Up = this, Ext = x };
		}
		internal override void Init(CompanyClass c, BoObjectTypes t) { base.Init(c, t); ((TaxExtensionClass)TaxExtension).C = c; }
		public int DocEntry => G<int>();
		public int DocNum { get => G<int>(); set => P(value); }
		public BoObjectTypes DocObjectCode => Type;
		public string CardCode { get => G<string>(); set => P(value); }
		public string CardName { get => G<string>(); set => P(value); }
		public DateTime DocDate { get => G<DateTime>(); set => P(value); }
		public DateTime DocDueDate { get => G<DateTime>(); set => P(value); }
		public DateTime TaxDate { get => G<DateTime>(); set => P(value); }
		public string Address { get => G<string>(); set => P(value); }
		public string Address2 { get => G<string>(); set => P(value); }
		public string ShipToCode { get => G<string>(); set => P(value); }
		public int Series { get => G<int>(); set => P(value); }
		public int AttachmentEntry { get => G<int>("AtcEntry"); set => P(value, "AtcEntry"); }
		public double DiscountPercent { get => G<double>("DiscPrcnt"); set => P(value, "DiscPrcnt"); }
		public BoYesNoEnum ReserveInvoice { get => G<BoYesNoEnum>("isIns"); set => P(value, "isIns"); }
		public string Comments { get => G<string>(); set => P(value); }
		public int SalesPersonCode { get => G<int>("SlpCode"); set => P(value, "SlpCode"); }
		public BoDocumentSubType DocumentSubType { get => G<BoDocumentSubType>("DocSubType"); set => P(value, "DocSubType"); }
		public BoDocWhsUpdateTypes WareHouseUpdateType { get => G<BoDocWhsUpdateTypes>(); set => P(value); }
		public int NumberOfInstallments { get => G<int>("Installmnt"); set => P(value, "Installmnt"); }
		public BoYesNoEnum HandWritten { get => G<BoYesNoEnum>("Handwrtten"); set => P(value, "Handwrtten"); }
		public Document_Lines Lines { get; }
		public Document_SpecialLines SpecialLines { get; }
		public AddressExtension AddressExtension { get; }
		public TaxExtension TaxExtension { get; }
		public bool GetByKey(int DocEntry) => Load(DocEntry);
		/// <summary>
		/// Only the header is flagged and saved here, so the lines keep their open status and open
		/// quantity; in SAP Business One, cancelling a document closes its lines as well.
		/// </summary>
		public int Cancel() { P("Y", "CANCELED"); P("C", "DocStatus"); return Update(); }
		internal override void Before(bool pAdd)
		{
			P((int)Type, "ObjType");
			if (!pAdd) return;
			// No totals, tax, stock or journal postings are computed when a document is added
			// here, whereas SAP Business One fills them in itself.
			P(C.Next(Tab, "DocEntry"), "DocEntry");
			// DocNum comes from C.Next on the header table here, not from the next number of the
			// document's Series as SAP Business One draws it.
			if (DocNum == 0) P(C.Next(Tab, "DocNum"), "DocNum");
			foreach (var c in new[] { "DocStatus:O", "DocType:I", "CANCELED:N" }.Select(s => s.Split(':')))
				if (G<string>(c[0]) == "") P(c[1], c[0]);
			if (DocDate == Conv.NoDate) DocDate = DateTime.Today;
		}
	}
	public interface IDocument_Lines
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		void Delete();
		int LineNum { get; }
		int VisualOrder { get; }
		string ItemCode { get; set; }
		string ItemDescription { get; set; }
		double Quantity { get; set; }
		BoItemTreeTypes TreeType { get; set; }
		double UnitPrice { get; set; }
		double Price { get; set; }
		string Currency { get; set; }
		double LineTotal { get; set; }
		double DiscountPercent { get; set; }
		double GrossBuyPrice { get; set; }
		double UnitsOfMeasurment { get; set; }
		BoStatus LineStatus { get; }
		double RemainingOpenQuantity { get; }
		double Weight1 { get; set; }
		string WarehouseCode { get; set; }
		UserFields UserFields { get; }
	}
	public interface Document_Lines : IDocument_Lines { }
	public class Document_LinesClass : Lines, Document_Lines
	{
		internal override string Tab => ((DocumentsClass)Up).Code + "1";
		internal override string[] Fk => new[] { "DocEntry" };
		internal override string Num => "LineNum";
		public int LineNum => G<int>();
		public int VisualOrder => G<int>("VisOrder");
		public string ItemCode { get => G<string>(); set => P(value); }
		public string ItemDescription { get => G<string>("Dscription"); set => P(value, "Dscription"); }
		public double Quantity { get => G<double>(); set { P(value); Reprice(); } }
		public BoItemTreeTypes TreeType { get => G<BoItemTreeTypes>(); set => P(value); }
		public double UnitPrice { get => G<double>("PriceBefDi"); set { P(value, "PriceBefDi"); Reprice(); } }
		public double Price { get => G<double>(); set => P(value); }
		public string Currency { get => G<string>(); set => P(value); }
		public double LineTotal { get => G<double>(); set => P(value); }
		public double DiscountPercent { get => G<double>("DiscPrcnt"); set { P(value, "DiscPrcnt"); Reprice(); } }
		public double GrossBuyPrice { get => G<double>("GrossBuyPr"); set => P(value, "GrossBuyPr"); }
		public double UnitsOfMeasurment { get => G<double>("NumPerMsr"); set => P(value, "NumPerMsr"); }
		public BoStatus LineStatus => G<BoStatus>();
		public double RemainingOpenQuantity => G<double>("OpenQty");
		public double Weight1 { get => G<double>(); set => P(value); }
		public string WarehouseCode { get => G<string>("WhsCode"); set => P(value, "WhsCode"); }
		// A unit price set here gives the price after discount and the line total; new lines are open for their whole quantity.
		void Reprice()
		{
			if (Conv.V(D, "PriceBefDi") == null) return;
			Price = UnitPrice * (1 - DiscountPercent / 100);
			LineTotal = Price * Quantity;
		}
		internal override void Fill(Dictionary<string, object> r)
		{
			r["ObjType"] = (int)Up.Type;
			r["VisOrder"] = Rows.IndexOf(r);
			if (!r.ContainsKey("LineStatus")) { r["LineStatus"] = "O"; r["OpenQty"] = Conv.V(r, "Quantity"); }
		}
	}
	public interface IDocument_SpecialLines
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		int AfterLineNumber { get; set; }
		string LineText { get; set; }
	}
	public interface Document_SpecialLines : IDocument_SpecialLines { }
	public class Document_SpecialLinesClass : Lines, Document_SpecialLines
	{
		internal override string Tab => ((DocumentsClass)Up).Code + "10";
		internal override string[] Fk => new[] { "DocEntry" };
		internal override string Num => "LineSeq";
		internal override bool OneEmptyLine => false; // sans ligne spéciale : Count = 0
		public int AfterLineNumber { get => G<int>("AftLineNum"); set => P(value, "AftLineNum"); }
		public string LineText { get => G<string>(); set => P(value); }
	}
	public interface IAddressExtension
	{
		string ShipToStreet { get; set; }
		string ShipToStreetNo { get; set; }
		string ShipToBlock { get; set; }
		string ShipToBuilding { get; set; }
		string ShipToCity { get; set; }
		string ShipToZipCode { get; set; }
		string ShipToCounty { get; set; }
		string ShipToState { get; set; }
		string ShipToCountry { get; set; }
		string ShipToAddress2 { get; set; }
		string ShipToAddress3 { get; set; }
		string ShipToGlobalLocationNumber { get; set; }
		string BillToStreet { get; set; }
		string BillToStreetNo { get; set; }
		string BillToBlock { get; set; }
		string BillToBuilding { get; set; }
		string BillToCity { get; set; }
		string BillToZipCode { get; set; }
		string BillToCounty { get; set; }
		string BillToState { get; set; }
		string BillToCountry { get; set; }
		string BillToAddress2 { get; set; }
		string BillToAddress3 { get; set; }
		string BillToGlobalLocationNumber { get; set; }
	}
	public interface AddressExtension : IAddressExtension { }
	// The document's <xxx>12 row (ship-to columns end in S, bill-to in B); the tax extension shows the same row.
	public class AddressExtensionClass : Lines, AddressExtension
	{
		internal override string Tab => ((DocumentsClass)Up).Code + "12";
		internal override string[] Fk => new[] { "DocEntry" };
		public string ShipToStreet { get => G<string>("StreetS"); set => P(value, "StreetS"); }
		public string ShipToStreetNo { get => G<string>("StreetNoS"); set => P(value, "StreetNoS"); }
		public string ShipToBlock { get => G<string>("BlockS"); set => P(value, "BlockS"); }
		public string ShipToBuilding { get => G<string>("BuildingS"); set => P(value, "BuildingS"); }
		public string ShipToCity { get => G<string>("CityS"); set => P(value, "CityS"); }
		public string ShipToZipCode { get => G<string>("ZipCodeS"); set => P(value, "ZipCodeS"); }
		public string ShipToCounty { get => G<string>("CountyS"); set => P(value, "CountyS"); }
		public string ShipToState { get => G<string>("StateS"); set => P(value, "StateS"); }
		public string ShipToCountry { get => G<string>("CountryS"); set => P(value, "CountryS"); }
		public string ShipToAddress2 { get => G<string>("Address2S"); set => P(value, "Address2S"); }
		public string ShipToAddress3 { get => G<string>("Address3S"); set => P(value, "Address3S"); }
		public string ShipToGlobalLocationNumber { get => G<string>("GlbLocNumS"); set => P(value, "GlbLocNumS"); }
		public string BillToStreet { get => G<string>("StreetB"); set => P(value, "StreetB"); }
		public string BillToStreetNo { get => G<string>("StreetNoB"); set => P(value, "StreetNoB"); }
		public string BillToBlock { get => G<string>("BlockB"); set => P(value, "BlockB"); }
		public string BillToBuilding { get => G<string>("BuildingB"); set => P(value, "BuildingB"); }
		public string BillToCity { get => G<string>("CityB"); set => P(value, "CityB"); }
		public string BillToZipCode { get => G<string>("ZipCodeB"); set => P(value, "ZipCodeB"); }
		public string BillToCounty { get => G<string>("CountyB"); set => P(value, "CountyB"); }
		public string BillToState { get => G<string>("StateB"); set => P(value, "StateB"); }
		public string BillToCountry { get => G<string>("CountryB"); set => P(value, "CountryB"); }
		public string BillToAddress2 { get => G<string>("Address2B"); set => P(value, "Address2B"); }
		public string BillToAddress3 { get => G<string>("Address3B"); set => P(value, "Address3B"); }
		public string BillToGlobalLocationNumber { get => G<string>("GlbLocNumB"); set => P(value, "GlbLocNumB"); }
	}
	public interface ITaxExtension
	{
		string StreetS { get; set; }
		string BlockS { get; set; }
		string BuildingS { get; set; }
		string CityS { get; set; }
		string ZipCodeS { get; set; }
		string StateS { get; set; }
		string CountryS { get; set; }
		string StreetB { get; set; }
		string BlockB { get; set; }
		string BuildingB { get; set; }
		string CityB { get; set; }
		string ZipCodeB { get; set; }
		string StateB { get; set; }
		string CountryB { get; set; }
	}
	public interface TaxExtension : ITaxExtension { }
	public class TaxExtensionClass : Rw, TaxExtension
	{
		internal BO Up; internal AddressExtensionClass Ext;
		internal override string Tab => Ext.Tab;
		string T(string c) => (string)Conv.To(typeof(string), Conv.V(Ext.D, c));
		public string StreetS { get => T("StreetS"); set => Ext.D["StreetS"] = value; }
		public string BlockS { get => T("BlockS"); set => Ext.D["BlockS"] = value; }
		public string BuildingS { get => T("BuildingS"); set => Ext.D["BuildingS"] = value; }
		public string CityS { get => T("CityS"); set => Ext.D["CityS"] = value; }
		public string ZipCodeS { get => T("ZipCodeS"); set => Ext.D["ZipCodeS"] = value; }
		public string StateS { get => T("StateS"); set => Ext.D["StateS"] = value; }
		public string CountryS { get => T("CountryS"); set => Ext.D["CountryS"] = value; }
		public string StreetB { get => T("StreetB"); set => Ext.D["StreetB"] = value; }
		public string BlockB { get => T("BlockB"); set => Ext.D["BlockB"] = value; }
		public string BuildingB { get => T("BuildingB"); set => Ext.D["BuildingB"] = value; }
		public string CityB { get => T("CityB"); set => Ext.D["CityB"] = value; }
		public string ZipCodeB { get => T("ZipCodeB"); set => Ext.D["ZipCodeB"] = value; }
		public string StateB { get => T("StateB"); set => Ext.D["StateB"] = value; }
		public string CountryB { get => T("CountryB"); set => Ext.D["CountryB"] = value; }
	}
	// Read by the callers through reflection only.
	public interface IDocumentsAdditionalExpenses { int ExpenseCode { get; set; } double LineTotal { get; set; } }
	public interface IDocument_LinesAdditionalExpenses { int ExpenseCode { get; set; } double LineTotal { get; set; } }

	public interface IProductTrees
	{
		string TreeCode { get; set; }
		BoItemTreeTypes TreeType { get; set; }
		double Quantity { get; set; }
		int PriceList { get; set; }
		ProductTrees_Lines Items { get; }
		UserFields UserFields { get; }
		bool GetByKey(string TreeCode);
		int Add();
		int Update();
	}
	public interface ProductTrees : IProductTrees { }
	public class ProductTreesClass : BO, ProductTrees
	{
		internal override string Tab => "OITT";
		internal override string[] Key => new[] { "Code" };
		public ProductTreesClass() { Items = Sub<ProductTrees_LinesClass>(); }
		public string TreeCode { get => G<string>("Code"); set => P(value, "Code"); }
		public BoItemTreeTypes TreeType { get => G<BoItemTreeTypes>(); set => P(value); }
		public double Quantity { get => G<double>("Qauntity"); set => P(value, "Qauntity"); }
		public int PriceList { get => G<int>(); set => P(value); }
		public ProductTrees_Lines Items { get; }
		public bool GetByKey(string TreeCode) => Load(TreeCode);
	}
	public interface IProductTrees_Lines
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		string ItemCode { get; set; }
		double Quantity { get; set; }
		double Price { get; set; }
		string Currency { get; set; }
		int PriceList { get; set; }
		UserFields UserFields { get; }
	}
	public interface ProductTrees_Lines : IProductTrees_Lines { }
	public class ProductTrees_LinesClass : Lines, ProductTrees_Lines
	{
		internal override string Tab => "ITT1";
		internal override string[] Fk => new[] { "Father" };
		internal override string Num => "ChildNum";
		public string ItemCode { get => G<string>("Code"); set => P(value, "Code"); }
		public double Quantity { get => G<double>(); set => P(value); }
		public double Price { get => G<double>(); set => P(value); }
		public string Currency { get => G<string>(); set => P(value); }
		public int PriceList { get => G<int>(); set => P(value); }
	}

	public interface IBusinessPartners
	{
		string CardCode { get; set; }
		string CardName { get; set; }
		string CardType { get; set; }
		int Series { get; set; }
		string ContactPerson { get; set; }
		string ShipToDefault { get; set; }
		string BilltoDefault { get; set; }
		string PeymentMethodCode { get; set; }
		BoYesNoEnum PaymentBlock { get; set; }
		int PaymentBlockDescription { get; set; }
		string DefaultBankCode { get; set; }
		string DefaultBranch { get; set; }
		string BankCountry { get; set; }
		string DefaultAccount { get; set; }
		EffectivePriceEnum EffectivePrice { get; set; }
		BPAddresses Addresses { get; }
		ContactEmployees ContactEmployees { get; }
		BPBankAccounts BPBankAccounts { get; }
		BPDiscountGroups DiscountGroups { get; }
		UserFields UserFields { get; }
		DataBrowser Browser { get; }
		bool GetByKey(string CardCode);
		int Add();
		int Update();
		string GetAsXML();
	}
	public interface BusinessPartners : IBusinessPartners { }
	public class BusinessPartnersClass : BO, BusinessPartners
	{
		internal override string Tab => "OCRD";
		internal override string[] Key => new[] { "CardCode" };
		public BusinessPartnersClass() { Addresses = Sub<BPAddressesClass>(); ContactEmployees = Sub<ContactEmployeesClass>(); BPBankAccounts = Sub<BPBankAccountsRows>(); DiscountGroups = Sub<BPDiscountGroupsClass>(); }
		public string CardCode { get => G<string>(); set => P(value); }
		public string CardName { get => G<string>(); set => P(value); }
		/// <summary>
		/// No default type is set on Add here, unlike SAP Business One, where a new partner is a
		/// customer unless CardType says otherwise.
		/// </summary>
		public string CardType { get => G<string>(); set => P(value); }
		/// <summary>
		/// Setting Series does not produce a CardCode on Add in this stub, while SAP Business One
		/// numbers the partner from a series with automatic numbering.
		/// </summary>
		public int Series { get => G<int>(); set => P(value); }
		public string ContactPerson { get => G<string>("CntctPrsn"); set => P(value, "CntctPrsn"); }
		public string ShipToDefault { get => G<string>("ShipToDef"); set => P(value, "ShipToDef"); }
		public string BilltoDefault { get => G<string>("BillToDef"); set => P(value, "BillToDef"); }
		public string PeymentMethodCode { get => G<string>("PymCode"); set => P(value, "PymCode"); }
		public BoYesNoEnum PaymentBlock { get => G<BoYesNoEnum>("PaymBlock"); set => P(value, "PaymBlock"); }
		public int PaymentBlockDescription { get => G<int>("PaymBlkDsc"); set => P(value, "PaymBlkDsc"); }
		public string DefaultBankCode { get => G<string>("BankCode"); set => P(value, "BankCode"); }
		public string DefaultBranch { get => G<string>("DflBranch"); set => P(value, "DflBranch"); }
		public string BankCountry { get => G<string>("BankCountr"); set => P(value, "BankCountr"); }
		public string DefaultAccount { get => G<string>("DflAccount"); set => P(value, "DflAccount"); }
		public EffectivePriceEnum EffectivePrice { get => G<EffectivePriceEnum>("EffecPrice"); set => P(value, "EffecPrice"); }
		public BPAddresses Addresses { get; }
		public ContactEmployees ContactEmployees { get; }
		public BPBankAccounts BPBankAccounts { get; }
		public BPDiscountGroups DiscountGroups { get; }
		public bool GetByKey(string CardCode) => Load(CardCode);
	}
	public interface IBPAddresses
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		void Delete();
		string AddressName { get; set; }
		BoAddressType AddressType { get; set; }
		string Street { get; set; }
		string Block { get; set; }
		string ZipCode { get; set; }
		string City { get; set; }
		string County { get; set; }
		string State { get; set; }
		string Country { get; set; }
	}
	public interface BPAddresses : IBPAddresses { }
	public class BPAddressesClass : Lines, BPAddresses
	{
		internal override string Tab => "CRD1";
		internal override string[] Fk => new[] { "CardCode" };
		internal override string Num => "LineNum";
		public string AddressName { get => G<string>("Address"); set => P(value, "Address"); }
		public BoAddressType AddressType { get => G<BoAddressType>("AdresType"); set => P(value, "AdresType"); }
		public string Street { get => G<string>(); set => P(value); }
		public string Block { get => G<string>(); set => P(value); }
		public string ZipCode { get => G<string>(); set => P(value); }
		public string City { get => G<string>(); set => P(value); }
		public string County { get => G<string>(); set => P(value); }
		public string State { get => G<string>(); set => P(value); }
		public string Country { get => G<string>(); set => P(value); }
	}
	public interface IContactEmployees
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		void Delete();
		string Name { get; set; }
		string E_Mail { get; set; }
		string Phone1 { get; set; }
	}
	public interface ContactEmployees : IContactEmployees { }
	public class ContactEmployeesClass : Lines, ContactEmployees
	{
		internal override string Tab => "OCPR";
		internal override string[] Fk => new[] { "CardCode" };
		internal override string Order => "CntctCode";
		internal override void Fill(Dictionary<string, object> r) { if (Conv.Str(Conv.V(r, "CntctCode")) == "") r["CntctCode"] = C.Next("OCPR", "CntctCode"); }
		public string Name { get => G<string>(); set => P(value); }
		public string E_Mail { get => G<string>("E_MailL"); set => P(value, "E_MailL"); }
		public string Phone1 { get => G<string>("Tel1"); set => P(value, "Tel1"); }
	}
	public class BPBankAccountsRows : Lines, BPBankAccounts
	{
		internal override string Tab => "OCRB";
		internal override string[] Fk => new[] { "CardCode" };
		internal override bool OneEmptyLine => false; // sans compte : Count = 0
		public string BankCode { get => G<string>(); set => P(value); }
		public string BPCode { get => G<string>("CardCode"); set => P(value, "CardCode"); }
		public string Branch { get => G<string>(); set => P(value); }
		public string Country { get => G<string>(); set => P(value); }
		public string AccountNo { get => G<string>("Account"); set => P(value, "Account"); }
	}
	public interface IBPDiscountGroups
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		void Delete();
		DiscountGroupBaseObjectEnum BaseObjectType { get; set; }
		string ObjectEntry { get; set; }
		double DiscountPercentage { get; set; }
	}
	public interface BPDiscountGroups : IBPDiscountGroups { }
	public class BPDiscountGroupsClass : Lines, BPDiscountGroups
	{
		internal override string Tab => "OSPG";
		internal override string[] Fk => new[] { "CardCode" };
		internal override bool OneEmptyLine => false; // sans groupe : Count = 0
		public DiscountGroupBaseObjectEnum BaseObjectType { get => G<DiscountGroupBaseObjectEnum>("ObjType"); set => P(value, "ObjType"); }
		public string ObjectEntry { get => G<string>("ObjKey"); set => P(value, "ObjKey"); }
		public double DiscountPercentage { get => G<double>("Discount"); set => P(value, "Discount"); }
	}

	public interface IServiceContracts
	{
		int ContractID { get; }
		BoContractTypes ContractType { get; set; }
		BoServiceTypes ServiceType { get; set; }
		BoSvcContractStatus Status { get; set; }
		string CustomerCode { get; set; }
		string Description { get; set; }
		DateTime StartDate { get; set; }
		DateTime EndDate { get; set; }
		DateTime TerminationDate { get; set; }
		BoYesNoEnum IncludeHolidays { get; set; }
		BoYesNoEnum IncludeLabor { get; set; }
		BoYesNoEnum IncludeParts { get; set; }
		BoYesNoEnum IncludeTravel { get; set; }
		BoYesNoEnum Renewal { get; set; }
		int ReminderTime { get; set; }
		int RemindUnit { get; set; }
		int ResolutionTime { get; set; }
		int ResolutionUnit { get; set; }
		int ResponseTime { get; set; }
		int ResponseUnit { get; set; }
		BoYesNoEnum MondayEnabled { get; set; }
		DateTime MondayStart { get; set; }
		DateTime MondayEnd { get; set; }
		BoYesNoEnum TuesdayEnabled { get; set; }
		DateTime TuesdayStart { get; set; }
		DateTime TuesdayEnd { get; set; }
		BoYesNoEnum WednesdayEnabled { get; set; }
		DateTime WednesdayStart { get; set; }
		DateTime WednesdayEnd { get; set; }
		BoYesNoEnum ThursdayEnabled { get; set; }
		DateTime ThursdayStart { get; set; }
		DateTime ThursdayEnd { get; set; }
		BoYesNoEnum FridayEnabled { get; set; }
		DateTime FridayStart { get; set; }
		DateTime FridayEnd { get; set; }
		BoYesNoEnum SaturdayEnabled { get; set; }
		DateTime SaturdayStart { get; set; }
		DateTime SaturdayEnd { get; set; }
		BoYesNoEnum SundayEnabled { get; set; }
		DateTime SundayStart { get; set; }
		DateTime SundayEnd { get; set; }
		ServiceContract_Lines Lines { get; }
		UserFields UserFields { get; }
		DataBrowser Browser { get; }
		bool GetByKey(int ContractID);
		int Add();
		int Update();
		string GetAsXML();
	}
	public interface ServiceContracts : IServiceContracts { }
	// OCTR columns carry the property names.
	public class ServiceContractsClass : BO, ServiceContracts
	{
		internal override string Tab => "OCTR";
		internal override string[] Key => new[] { "ContractID" };
		public ServiceContractsClass() { Lines = Sub<ServiceContract_LinesClass>(); }
		internal override void Before(bool pAdd) { if (pAdd) P(C.Next(Tab, "ContractID"), "ContractID"); }
		public int ContractID => G<int>();
		public BoContractTypes ContractType { get => G<BoContractTypes>(); set => P(value); }
		public BoServiceTypes ServiceType { get => G<BoServiceTypes>(); set => P(value); }
		public BoSvcContractStatus Status { get => G<BoSvcContractStatus>(); set => P(value); }
		public string CustomerCode { get => G<string>(); set => P(value); }
		public string Description { get => G<string>(); set => P(value); }
		public DateTime StartDate { get => G<DateTime>(); set => P(value); }
		public DateTime EndDate { get => G<DateTime>(); set => P(value); }
		public DateTime TerminationDate { get => G<DateTime>(); set => P(value); }
		public BoYesNoEnum IncludeHolidays { get => G<BoYesNoEnum>(); set => P(value); }
		public BoYesNoEnum IncludeLabor { get => G<BoYesNoEnum>(); set => P(value); }
		public BoYesNoEnum IncludeParts { get => G<BoYesNoEnum>(); set => P(value); }
		public BoYesNoEnum IncludeTravel { get => G<BoYesNoEnum>(); set => P(value); }
		public BoYesNoEnum Renewal { get => G<BoYesNoEnum>(); set => P(value); }
		public int ReminderTime { get => G<int>(); set => P(value); }
		public int RemindUnit { get => G<int>(); set => P(value); }
		public int ResolutionTime { get => G<int>(); set => P(value); }
		public int ResolutionUnit { get => G<int>(); set => P(value); }
		public int ResponseTime { get => G<int>(); set => P(value); }
		public int ResponseUnit { get => G<int>(); set => P(value); }
		public BoYesNoEnum MondayEnabled { get => G<BoYesNoEnum>(); set => P(value); }
		public DateTime MondayStart { get => G<DateTime>(); set => P(value); }
		public DateTime MondayEnd { get => G<DateTime>(); set => P(value); }
		public BoYesNoEnum TuesdayEnabled { get => G<BoYesNoEnum>(); set => P(value); }
		public DateTime TuesdayStart { get => G<DateTime>(); set => P(value); }
		public DateTime TuesdayEnd { get => G<DateTime>(); set => P(value); }
		public BoYesNoEnum WednesdayEnabled { get => G<BoYesNoEnum>(); set => P(value); }
		public DateTime WednesdayStart { get => G<DateTime>(); set => P(value); }
		public DateTime WednesdayEnd { get => G<DateTime>(); set => P(value); }
		public BoYesNoEnum ThursdayEnabled { get => G<BoYesNoEnum>(); set => P(value); }
		public DateTime ThursdayStart { get => G<DateTime>(); set => P(value); }
		public DateTime ThursdayEnd { get => G<DateTime>(); set => P(value); }
		public BoYesNoEnum FridayEnabled { get => G<BoYesNoEnum>(); set => P(value); }
		public DateTime FridayStart { get => G<DateTime>(); set => P(value); }
		public DateTime FridayEnd { get => G<DateTime>(); set => P(value); }
		public BoYesNoEnum SaturdayEnabled { get => G<BoYesNoEnum>(); set => P(value); }
		public DateTime SaturdayStart { get => G<DateTime>(); set => P(value); }
		public DateTime SaturdayEnd { get => G<DateTime>(); set => P(value); }
		public BoYesNoEnum SundayEnabled { get => G<BoYesNoEnum>(); set => P(value); }
		public DateTime SundayStart { get => G<DateTime>(); set => P(value); }
		public DateTime SundayEnd { get => G<DateTime>(); set => P(value); }
		public ServiceContract_Lines Lines { get; }
		public bool GetByKey(int ContractID) => Load(ContractID);
	}
	public interface IServiceContract_Lines
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		string ItemCode { get; set; }
		int ItemGroup { get; set; }
		string InternalSerialNum { get; set; }
		string ManufacturerSerialNum { get; set; }
		DateTime StartDate { get; set; }
		DateTime EndDate { get; set; }
		DateTime TerminationDate { get; set; }
		UserFields UserFields { get; }
	}
	public interface ServiceContract_Lines : IServiceContract_Lines { }
	public class ServiceContract_LinesClass : Lines, ServiceContract_Lines
	{
		internal override string Tab => "CTR1";
		internal override string[] Fk => new[] { "ContractID" };
		internal override string Num => "Line";
		internal override int First => 1; // les lignes de contrat sont numérotées à partir de 1
		public string ItemCode { get => G<string>(); set => P(value); }
		public int ItemGroup { get => G<int>(); set => P(value); }
		public string InternalSerialNum { get => G<string>("InternalSN"); set => P(value, "InternalSN"); }
		public string ManufacturerSerialNum { get => G<string>("ManufSN"); set => P(value, "ManufSN"); }
		public DateTime StartDate { get => G<DateTime>(); set => P(value); }
		public DateTime EndDate { get => G<DateTime>(); set => P(value); }
		public DateTime TerminationDate { get => G<DateTime>(); set => P(value); }
	}

	public interface ICustomerEquipmentCards
	{
		int EquipmentCardNum { get; }
		string CustomerCode { get; set; }
		string ItemCode { get; set; }
		string InternalSerialNum { get; set; }
		string ManufacturerSerialNum { get; set; }
		UserFields UserFields { get; }
		DataBrowser Browser { get; }
		bool GetByKey(int EquipmentCardNum);
		int Add();
		int Update();
		string GetAsXML();
	}
	public interface CustomerEquipmentCards : ICustomerEquipmentCards { }
	public class CustomerEquipmentCardsClass : BO, CustomerEquipmentCards
	{
		internal override string Tab => "OINS";
		internal override string[] Key => new[] { "insID" };
		internal override void Before(bool pAdd) { if (pAdd) P(C.Next(Tab, "insID"), "insID"); }
		public int EquipmentCardNum => G<int>("insID");
		public string CustomerCode { get => G<string>("customer"); set => P(value, "customer"); }
		public string ItemCode { get => G<string>("itemCode"); set => P(value, "itemCode"); }
		public string InternalSerialNum { get => G<string>("internalSN"); set => P(value, "internalSN"); }
		public string ManufacturerSerialNum { get => G<string>("manufSN"); set => P(value, "manufSN"); }
		public bool GetByKey(int EquipmentCardNum) => Load(EquipmentCardNum);
	}

	public interface IUserTables
	{
		int Count { get; }
		UserTable Item(object Index);
	}
	public interface UserTables : IUserTables { }
	// The user tables recorded in OUTB, in table number order.
	public class UserTablesClass : UserTables
	{
		internal CompanyClass C;
		List<string> Names => C.Rows("SELECT \"TableName\" FROM \"OUTB\" ORDER BY \"TblNum\"").Select(r => Conv.Str(r["TableName"])).ToList();
		public int Count => Names.Count;
		public UserTable Item(object Index)
		{
			var n = Names;
			var s = Index is string t ? n.FirstOrDefault(x => string.Equals(x, t.TrimStart('@'), StringComparison.OrdinalIgnoreCase)) : Convert.ToInt32(Index) < n.Count ? n[Convert.ToInt32(Index)] : null;
			if (s == null) throw new ArgumentException("Table utilisateur introuvable : " + Index);
			var u = new UserTableClass { Name0 = s };
			u.Init(C, BoObjectTypes.oUserTables);
			return u;
		}
	}
	public interface IUserTable
	{
		string TableName { get; }
		string Code { get; set; }
		string Name { get; set; }
		UserFields UserFields { get; }
		bool GetByKey(string Code);
		int Add();
		int Update();
		int Remove();
	}
	public interface UserTable : IUserTable { }
	/// <summary>
	/// Add writes the row as given and does not require a Code, unlike SAP Business One, which
	/// refuses a row without one in a table that has no object type.
	/// </summary>
	public class UserTableClass : BO, UserTable
	{
		internal string Name0;
		internal override string Tab => "@" + Name0;
		internal override string[] Key => new[] { "Code" };
		public string TableName => Name0;
		public string Code { get => G<string>(); set => P(value); }
		public string Name { get => G<string>(); set => P(value); }
		public bool GetByKey(string Code) => Load(Code);
	}
}
