/*
 * Declares managed wrappers for COM coclasses whose methods all run inside the COM server. Each
 * class is marked ComImport with a class Guid, so constructing one asks COM to create the object
 * registered under that Guid. Every extern method is then forwarded to that object through the
 * interfaces the class lists. Two shapes repeat: single-record classes with XML methods that take
 * a file name or string and return a string or nothing, and collection classes that add, index and
 * enumerate such records and write the whole set out. Three enums, also carrying Guid attributes,
 * give names to integer codes.
 */
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	#pragma warning disable 1591

    /// <summary>
    /// TypeLibType 2 is FCanCreate, so the type can be created directly. ClassInterfaceType.None
    /// generates no class interface, so late-bound callers reach the methods only through
    /// IPMC_SubprojectTypeData and PMC_SubprojectTypeData. No method here has a managed body; the
    /// runtime routes each call to the COM object, and a failing HRESULT comes back as an
    /// exception.
    /// </summary>
    [TypeLibType((System.Int16)2)]
	[ComImport]
	[Guid("6EA76456-65B3-4E64-B629-FAC3A077EA49")]
	[ClassInterface(ClassInterfaceType.None)]
	public class PMC_SubprojectTypeDataClass : IPMC_SubprojectTypeData, PMC_SubprojectTypeData
	{
		/// <summary>
		/// DispId is the dispatch identifier that late-bound callers use, and it must match the
		/// server's type library; renumbering breaks IDispatch calls even when the compiled code
		/// still builds. The file name is marshaled as a BSTR and is In only, so nothing is copied
		/// back into the managed string.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		/// <summary>
		/// The returned BSTR is turned into a managed string by the marshaler, which also frees the
		/// native copy.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
		
		/// <summary>
		/// The From methods take input in the same two forms that ToXMLFile and ToXMLString
		/// produce. Only the record classes declare them; the collection classes in this file have
		/// Add and Item instead.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
	}

    /// <summary>
    /// DefaultMember("Item") together with DispId(0) on Item makes Item the default member.
    /// Late-bound callers can therefore index the collection without naming the method.
    /// </summary>
    [TypeLibType((System.Int16)2)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("14E86685-8CA6-465C-B3CE-CA3103339166")]
	[ComImport]
	[DefaultMember("Item")]
	public class PMC_SubprojectTypesCollectionClass : IPMC_SubprojectTypesCollection, PMC_SubprojectTypesCollection, IEnumerable
	{
		/// <summary>
		/// DispId -4 is DISPID_NEWENUM, and TypeLibFunc 1 marks the method as restricted so type
		/// browsers hide it. The custom marshaler wraps the server's IEnumVARIANT in an IEnumerator
		/// so foreach works. Each element arrives typed as object and needs a cast to
		/// PMC_SubprojectTypeData before typed use.
		/// </summary>
		[TypeLibFunc((System.Int16)1)]
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
		public virtual extern IEnumerator GetEnumerator();
		
		/// <summary>
		/// The index is marshaled as a VARIANT (UnmanagedType.Struct), so the COM object alone
		/// decides which kinds of index it accepts and what happens when one is out of range. The
		/// result comes back as an interface pointer.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern PMC_SubprojectTypeData Item([MarshalAs(UnmanagedType.Struct), In] object vtIndex);
		
		/// <summary>
		/// Takes no arguments and returns an interface reference to the element it creates. Any
		/// setup of that element happens through the returned reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PMC_SubprojectTypeData Add();
		
		/// <summary>
		/// In the collections the XML methods use DispIds 3 to 5, not 1 to 3 as in the record
		/// classes, because 0 and 2 belong to Item and Add. Ids are scoped per interface, so the
		/// two numberings never clash.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
	}

    /// <summary>
    /// Same layout and DispIds as the subproject type collection, with PMC_TaskData elements. The
    /// fully qualified System.Collections.IEnumerable is the same type that the using directive
    /// brings in.
    /// </summary>
    [TypeLibType((System.Int16)2)]
	[ComImport]
	[DefaultMember("Item")]
	[Guid("DA6487B7-7DFE-4001-9C94-7857DA3CFBFF")]
	[ClassInterface(ClassInterfaceType.None)]
	public class PMC_TaskCollectionClass : IPMC_TaskCollection, PMC_TaskCollection, System.Collections.IEnumerable
	{
		/// <summary>
		/// Enumerated elements are PMC_TaskData references typed as object.
		/// </summary>
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc((System.Int16)1)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
		public virtual extern IEnumerator GetEnumerator();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PMC_TaskData Item([MarshalAs(UnmanagedType.Struct), In] object vtIndex);
		
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PMC_TaskData Add();
		
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
	}

    /// <summary>
    /// Record counterpart of the task collection, with the same five XML methods and DispIds 1 to 5
    /// as the other record classes.
    /// </summary>
    [TypeLibType((System.Int16)2)]
	[ComImport]
	[Guid("B9E0ED3C-254B-4C3D-8C14-10E5435DAD1A")]
	[ClassInterface(ClassInterfaceType.None)]
	public class PMC_TaskDataClass : IPMC_TaskData, PMC_TaskData
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
	}

    /// <summary>
    /// No member has an explicit value, so they are numbered 0 to 4 in declaration order. Inserting
    /// or reordering members changes the integer behind every later name.
    /// </summary>
    [Guid("D8365344-F680-41B9-9644-47B999BCBE3F")]
	public enum PMCategorizeTypeEnum
	{
		/// <summary>
		/// With value 0, this is what default(PMCategorizeTypeEnum) and any unassigned field of
		/// this type read as.
		/// </summary>
		pm_cat_Ignore,
		pm_cat_OpenAmountAP,
		pm_cat_OpenAmountAR,
		pm_cat_InvoicedAP,
		pm_cat_InvoicedAR
	}

	/// <summary>
	/// Every member has an explicit value, so declaration order has no effect on the numbers.
	/// Casting an integer that is not listed still succeeds and gives an unnamed value, for which
	/// Enum.IsDefined returns false.
	/// </summary>
	[Guid("3A3EB4BB-A21B-4B4F-9543-2D0607BA40EF")]
    public enum PMDocumentTypeEnum
    {
        pmdt_DocumentDraft = 112,
        pmdt_ManualJournalEntry = 30,
        pmdt_SalesQuotation = 23,
        pmdt_SalesOrder = 17,
        pmdt_Delivery = 15,
        pmdt_Return = 16,
        /// <summary>
        /// The underlying type is int, so values must stay at or below 2147483647; the largest
        /// here, 1470000113, fits.
        /// </summary>
        pmdt_ReturnRequest = 234000031,
        pmdt_ARDownPaymentRequest = 203002,
        pmdt_ARDownPaymentInvoice = 203,
        pmdt_ARInvoice = 13,
        pmdt_ARCreditMemo = 14,
        pmdt_ARReserveInvoice = 13002,
        pmdt_PurchaseQuotation = 540000006,
        pmdt_PurchaseOrder = 22,
        pmdt_PurchaseRequest = 1470000113,
        pmdt_GoodsReceiptPO = 20,
        pmdt_GoodsReturn = 21,
        pmdt_GoodsReturnRequest = 234000032,
        pmdt_APDownPaymentRequest = 204002,
        pmdt_APDownPaymentInvoice = 204,
        pmdt_APInvoice = 18,
        pmdt_APCreditMemo = 19,
        pmdt_APReserveInvoice = 18002,
        pmdt_ServiceCall = 191,
        pmdt_GoodsReceipt = 59,
        pmdt_GoodsIssue = 60,
        pmdt_ARCorrectionInvoice = 165,
        pmdt_ARCorrectionInvoiceReversal = 166,
        pmdt_APCorrectionInvoice = 163,
        pmdt_APCorrectionInvoiceReversal = 164,
    }

    /// <summary>
    /// Implicitly numbered 0, 1 and 2 in declaration order, so reordering members changes their
    /// integers.
    /// </summary>
    [Guid("13B8B43B-ED01-47DE-B836-300994C9E153")]
	public enum PMOperationTypeEnum
	{
		/// <summary>
		/// Value 0, so it is the default for unassigned fields of this type.
		/// </summary>
		pm_op_Ignore,
		pm_op_Add,
		pm_op_Subtract
	}

    /// <summary>
    /// Collection of PMS_ActivityData records with the same DispId layout as the PMC collections.
    /// Writing In before MarshalAs in the parameter attributes has no effect on marshaling.
    /// </summary>
    [TypeLibType((System.Int16)2)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	[Guid("9484FF1E-4B50-4729-8D55-A805C6DB0133")]
	[DefaultMember("Item")]
	public class PMS_ActivitiesCollectionClass : IPMS_ActivitiesCollection, PMS_ActivitiesCollection, IEnumerable
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4)]
		[TypeLibFunc((System.Int16)1)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
		public virtual extern IEnumerator GetEnumerator();
		
		/// <summary>
		/// The VARIANT index is interpreted by the COM object, as in the other collections.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern PMS_ActivityData Item([MarshalAs(UnmanagedType.Struct), In] object vtIndex);
		
		/// <summary>
		/// Returns the new activity as a PMS_ActivityData interface reference.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PMS_ActivityData Add();
		
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
	}

    /// <summary>
    /// Record class for a single activity, with the same five XML methods and DispIds 1 to 5 as the
    /// other record classes.
    /// </summary>
    [ComImport]
	[TypeLibType((System.Int16)2)]
	[Guid("33765C6B-B4AF-411D-8CC8-43EEA3F329B8")]
	[ClassInterface(ClassInterfaceType.None)]
	public class PMS_ActivityDataClass : IPMS_ActivityData, PMS_ActivityData
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}

    /// <summary>
    /// COM binds this class by its Guid, not its managed name. Renaming it would affect only
    /// managed callers, so the spelling is kept as declared.
    /// </summary>
    [Guid("DFB2B0BD-773B-4C67-85C9-01D7AA3B7DFC")]
	[TypeLibType((System.Int16)2)]
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	public class PMS_DocAttachementClass : IPMS_DocAttachement, PMS_DocAttachement
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
	}

    /// <summary>
    /// Collection whose Item, Add and enumerator all deal in PMS_DocAttachement references.
    /// </summary>
    [Guid("1763B039-BE40-4AED-95F7-C801124FB7F6")]
	[TypeLibType((System.Int16)2)]
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("Item")]
	public class PMS_DocAttachementsClass : IPMS_DocAttachements, PMS_DocAttachements, System.Collections.IEnumerable
	{
		[TypeLibFunc((System.Int16)1)]
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
		public virtual extern IEnumerator GetEnumerator();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PMS_DocAttachement Item([MarshalAs(UnmanagedType.Struct), In] object vtIndex);
		
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PMS_DocAttachement Add();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
	}

    /// <summary>
    /// Record class for a single document entry. Its DispId layout matches the other record
    /// classes.
    /// </summary>
    [Guid("84656AC2-58AC-43E3-B9BB-520DA5F4B958")]
	[TypeLibType((System.Int16)2)]
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	public class PMS_DocumentDataClass : IPMS_DocumentData, PMS_DocumentData
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void FromXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
	}

    /// <summary>
    /// Collection of PMS_DocumentData records. Enumeration yields them as object, as with the other
    /// collections.
    /// </summary>
    [TypeLibType((System.Int16)2)]
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("Item")]
	[Guid("63325680-CFC7-4FAC-AA11-A135C911C8B2")]
	public class PMS_DocumentsCollectionClass : IPMS_DocumentsCollection, PMS_DocumentsCollection, System.Collections.IEnumerable
	{
		[DispId(-4)]
		[TypeLibFunc((System.Int16)1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
		public virtual extern IEnumerator GetEnumerator();
		
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PMS_DocumentData Item([MarshalAs(UnmanagedType.Struct), In] object vtIndex);
		
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern PMS_DocumentData Add();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
	}

    /// <summary>
    /// Record class with the same five XML methods as the other record classes.
    /// </summary>
    [ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType((System.Int16)2)]
	[Guid("D9CC37B3-C796-49BF-93BD-2127B4CC8ECD")]
	public class PMS_OpenIssueDataClass : IPMS_OpenIssueData, PMS_OpenIssueData
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern void ToXMLFile([MarshalAs(UnmanagedType.BStr), In] string bstrFileName);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
		
		/// <summary>
		/// The order of attributes does not matter; DispId 3 still binds GetXMLSchema the same way.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(3)]
		public virtual extern string GetXMLSchema();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// DispId 5 completes the record pattern shared by every data class in this file.
		/// </summary>
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([MarshalAs(UnmanagedType.BStr), In] string bstrXML);
	}

	#pragma warning restore 1591
}
