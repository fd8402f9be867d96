/*
 * Wraps creatable COM classes for fixed-asset values, form column preferences, formatted searches
 * and advanced account rules, along with the integer enums they accept. Service classes take a
 * parameter object and return or update a data object: FixedAssetItemsServiceClass reads a values
 * list or an end balance for one FixedAssetValuesParams and writes the end balance back with the
 * same parameters, and FormPreferencesServiceClass does the same for column preferences. Data and
 * parameter classes move their content as XML through the To and From members, and collection
 * classes add an enumerator and an Item accessor. Each call goes straight to the COM object named
 * by its class's Guid.
 */
namespace SAPquadaTec
{
	/// <summary>
	/// End-balance data object: FixedAssetItemsServiceClass.GetAssetEndBalance returns one and
	/// UpdateAssetEndBalance takes one back, so reading, editing and writing a balance passes an
	/// instance of this type between those two calls.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("B65C6F63-31A2-4563-B1C9-284066FB71EF")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class FixedAssetEndBalanceClass : IFixedAssetEndBalance, FixedAssetEndBalance
	{
		/// <summary>
		/// bstrFileName is marshalled as a BSTR and passed in only. The COM object writes the file,
		/// so path handling and any failure come from that object, not from .NET file APIs.
		/// </summary>
		[System.Runtime.InteropServices.DispId(1)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		/// <summary>
		/// Returns the content as one BSTR converted to a managed string. The class keeps no
		/// managed state, so each call goes back to the COM object.
		/// </summary>
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String ToXMLString();
		/// <summary>
		/// Takes no argument and returns the schema text as a BSTR converted to a managed string.
		/// </summary>
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String GetXMLSchema();
		/// <summary>
		/// Returns void: the XML is loaded into this existing instance rather than into a new
		/// object.
		/// </summary>
		[System.Runtime.InteropServices.DispId(4)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(5)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrXML);
	}
	/// <summary>
	/// Service for asset values. The three GetDataInterface members hand out objects as untyped
	/// IDispatch, and the three members from DispId 10 onward each take a FixedAssetValuesParams
	/// that selects what they read or update.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("63C56181-2373-43BA-A08C-FC56A688C061")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class FixedAssetItemsServiceClass : IFixedAssetItemsService, FixedAssetItemsService
	{
		/// <summary>
		/// enumMSDI crosses as its integer, 0 to 3 for the four
		/// FixedAssetItemsServiceDataInterfaces members; for example, faisFixedAssetValuesParams
		/// sends 2. The result comes back as a plain object that the caller has to cast.
		/// </summary>
		[System.Runtime.InteropServices.DispId(1)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterface([System.Runtime.InteropServices.In()] FixedAssetItemsServiceDataInterfaces enumMSDI);
		/// <summary>
		/// Takes a file path and no enum, so nothing in the call states which kind of object the
		/// caller expects.
		/// </summary>
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLString([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrXMLString);
		/// <summary>
		/// Returns a FixedAssetValuesParamsCollection whose Item and Add are typed
		/// FixedAssetValues, so iterating the returned list yields values objects, not parameter
		/// objects.
		/// </summary>
		[System.Runtime.InteropServices.DispId(10)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern FixedAssetValuesParamsCollection GetAssetValuesList([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.InteropServices.In()] FixedAssetValuesParams pIFixedAssetValuesParams);
		/// <summary>
		/// Uses the same parameter type as GetAssetValuesList, so one FixedAssetValuesParams
		/// instance can drive both the list query and the balance query.
		/// </summary>
		[System.Runtime.InteropServices.DispId(11)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern FixedAssetEndBalance GetAssetEndBalance([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.InteropServices.In()] FixedAssetValuesParams pIFixedAssetValuesParams);
		/// <summary>
		/// Takes the parameters first and the balance second, and both cross as COM interface
		/// pointers, so the balance from GetAssetEndBalance can be passed back after editing.
		/// </summary>
		[System.Runtime.InteropServices.DispId(12)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void UpdateAssetEndBalance([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.InteropServices.In()] FixedAssetValuesParams pIFixedAssetValuesParams, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.InteropServices.In()] FixedAssetEndBalance pIFixedAssetEndBalance);
	}
	/// <summary>
	/// Values are set explicitly, 0 to 3, so inserting a member elsewhere cannot shift them;
	/// GetDataInterface receives exactly these integers.
	/// </summary>
	[System.Runtime.InteropServices.Guid("F8910009-C516-4545-94AF-865588690800")]
	public enum FixedAssetItemsServiceDataInterfaces
	{
		faisFixedAssetValues = 0,
		faisFixedAssetValuesCollection = 1,
		faisFixedAssetValuesParams = 2,
		faisFixedAssetEndBalance = 3
	}
	/// <summary>
	/// Element type of FixedAssetValuesParamsCollectionClass, whose Item and Add both return it.
	/// Its XML members match the end-balance class, with DispIds 1 to 5 in the same order.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("FAC2D191-0CCB-4516-BE85-85386775AA84")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class FixedAssetValuesClass : IFixedAssetValues, FixedAssetValues
	{
		[System.Runtime.InteropServices.DispId(1)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String ToXMLString();
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String GetXMLSchema();
		/// <summary>
		/// The file is opened by the COM object, not by managed code, so the path must be one that
		/// object can reach.
		/// </summary>
		[System.Runtime.InteropServices.DispId(4)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(5)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrXML);
	}
	/// <summary>
	/// Selector taken by each of the three asset-values calls of FixedAssetItemsServiceClass; a
	/// single instance can be reused across GetAssetValuesList, GetAssetEndBalance and
	/// UpdateAssetEndBalance.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("418CF798-C0FC-4E2F-BC9F-FD4E8C48CCC6")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class FixedAssetValuesParamsClass : IFixedAssetValuesParams, FixedAssetValuesParams
	{
		/// <summary>
		/// Writes this selector to a file; FromXMLFile at DispId 4 reads one back into an existing
		/// instance.
		/// </summary>
		[System.Runtime.InteropServices.DispId(1)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String ToXMLString();
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String GetXMLSchema();
		[System.Runtime.InteropServices.DispId(4)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(5)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrXML);
	}
	/// <summary>
	/// Although the name contains Params, this collection's Item and Add are typed
	/// FixedAssetValues. DefaultMember marks Item as the default member for languages that use one,
	/// but C# gets no indexer from it and must call Item(index).
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("3C3DCC70-857C-4F2C-B9C3-43A7256B039E")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	[System.Reflection.DefaultMember("Item")]
	public class FixedAssetValuesParamsCollectionClass : IFixedAssetValuesParamsCollection, FixedAssetValuesParamsCollection, System.Collections.IEnumerable
	{
		/// <summary>
		/// The custom marshaler turns the COM enumerator into an IEnumerator, so foreach over this
		/// collection yields objects that the loop casts to its variable type. For a COM object
		/// that cast queries the interface, and an element lacking it throws InvalidCastException.
		/// FRestricted hides the member only from scripting clients.
		/// </summary>
		[System.Runtime.InteropServices.DispId(-4)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
		/// <summary>
		/// vtIndex is sent as a VARIANT built from the boxed argument, so Item(1) and Item(1L)
		/// reach the COM side as different VARIANT types, a 4-byte and an 8-byte integer.
		/// </summary>
		[System.Runtime.InteropServices.DispId(0)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern FixedAssetValues Item([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), System.Runtime.InteropServices.In()] object vtIndex);
		/// <summary>
		/// Takes no argument and returns the element that the COM collection created, typed
		/// FixedAssetValues like Item.
		/// </summary>
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern FixedAssetValues Add();
		/// <summary>
		/// Unlike the single-object classes, this collection declares only the output side of XML:
		/// ToXMLFile, ToXMLString and GetXMLSchema.
		/// </summary>
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(4)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String ToXMLString();
		[System.Runtime.InteropServices.DispId(5)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String GetXMLSchema();
	}
	/// <summary>
	/// Explicit values 0 to 8, with fLetterEMPTY last at 8 rather than 0, so a default-initialised
	/// field of this type holds fLetterA, not fLetterEMPTY. Casting 9 compiles and yields a value
	/// with no member name.
	/// </summary>
	[System.Runtime.InteropServices.Guid("62DE8DE8-AAAF-4BEF-9936-610EFE917C35")]
	public enum FolioLetterEnum
	{
		fLetterA = 0,
		fLetterB = 1,
		fLetterC = 2,
		fLetterE = 3,
		fLetterM = 4,
		fLetterR = 5,
		fLetterT = 6,
		fLetterX = 7,
		fLetterEMPTY = 8
	}
	/// <summary>
	/// Daily 0, weekly 1, monthly 2. These integers are what cross to COM, so changing the
	/// assignments changes what the COM side receives.
	/// </summary>
	[System.Runtime.InteropServices.Guid("321A05A3-0402-4942-B5E5-88EC442602E5")]
	public enum ForecastViewTypeEnum
	{
		fvtDaily = 0,
		fvtWeekly = 1,
		fvtMonthly = 2
	}
	/// <summary>
	/// Reads and writes column preferences keyed by a ColumnsPreferencesParams:
	/// GetColumnsPreferences returns the preferences for the given parameters, and
	/// UpdateColumnsPreferences writes a preferences object back under the parameters passed with
	/// it.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("08F86A95-6E92-4287-AA3A-8B044183ED1F")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class FormPreferencesServiceClass : IFormPreferencesService, FormPreferencesService
	{
		/// <summary>
		/// enumMSDI sends 0 for fpsdiColumnsPreferences and 1 for fpsdiColumnsPreferencesParams;
		/// the result still comes back as an untyped object and needs a cast.
		/// </summary>
		[System.Runtime.InteropServices.DispId(1)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterface([System.Runtime.InteropServices.In()] FormPreferencesServiceDataInterfaces enumMSDI);
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLString([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrXMLString);
		[System.Runtime.InteropServices.DispId(10)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern ColumnsPreferences GetColumnsPreferences([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.InteropServices.In()] ColumnsPreferencesParams pIColumnsPreferencesParams);
		/// <summary>
		/// Parameter order is parameters first, then preferences, matching UpdateAssetEndBalance on
		/// the fixed-asset service.
		/// </summary>
		[System.Runtime.InteropServices.DispId(11)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void UpdateColumnsPreferences([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.InteropServices.In()] ColumnsPreferencesParams pIColumnsPreferencesParams, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface), System.Runtime.InteropServices.In()] ColumnsPreferences pIColumnsPreferences);
	}
	/// <summary>
	/// Explicit values 0 and 1 stay fixed even if members are added.
	/// </summary>
	[System.Runtime.InteropServices.Guid("E3EA66A3-F21F-4E96-9DC1-739B0F13B7F1")]
	public enum FormPreferencesServiceDataInterfaces
	{
		fpsdiColumnsPreferences = 0,
		fpsdiColumnsPreferencesParams = 1
	}
	/// <summary>
	/// Values 0 to 2 are set explicitly, so a default-initialised field of this type holds
	/// fsbfWhenExitingAlteredColumn.
	/// </summary>
	[System.Runtime.InteropServices.Guid("74105293-FFE4-47BD-BB4A-51A6BDC9EEA7")]
	public enum FormattedSearchByFieldEnum
	{
		fsbfWhenExitingAlteredColumn = 0,
		fsbfWhenFieldChanges = 1,
		fsbfWhenColumnValueChanges = 2
	}
	/// <summary>
	/// Record wrapper: GetByKey loads by an int and returns a bool, Add, Update and Remove return
	/// ints, and the eight properties carry the record's fields, with each get and each set being a
	/// separate COM call.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("B4031DD0-97CA-4315-8ED6-211B8368E96F")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class FormattedSearchesClass : IFormattedSearches, FormattedSearches
	{
		[System.Runtime.InteropServices.DispId(1)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void SaveToFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void SaveXML([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] ref string pbstrFileName);
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String GetAsXML();
		/// <summary>
		/// The key is an Int32 named lIndex, while FormID, ItemID, ColumnID and FieldID below are
		/// strings.
		/// </summary>
		[System.Runtime.InteropServices.DispId(6)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool GetByKey([System.Runtime.InteropServices.In()] System.Int32 lIndex);
		/// <summary>
		/// The int is the method's COM return value, not the HRESULT; a failing HRESULT is turned
		/// into a managed exception by the interop layer.
		/// </summary>
		[System.Runtime.InteropServices.DispId(7)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern System.Int32 Add();
		[System.Runtime.InteropServices.DispId(8)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern System.Int32 Update();
		[System.Runtime.InteropServices.DispId(9)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern System.Int32 Remove();
		/// <summary>
		/// Action holds a BoFormattedSearchActionEnum, and its integer value is what crosses to
		/// COM. ByField and Refresh below take BoYesNoEnum values rather than bool, so C# true and
		/// false cannot be assigned to them directly.
		/// </summary>
		public virtual extern BoFormattedSearchActionEnum Action { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
		/// <summary>
		/// No managed field backs these properties, so reading one right after setting it makes a
		/// second COM call and returns whatever the COM object now holds.
		/// </summary>
		public virtual extern string FormID { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
		public virtual extern string ItemID { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
		public virtual extern string ColumnID { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
		public virtual extern int QueryID { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
		public virtual extern BoYesNoEnum ByField { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
		public virtual extern BoYesNoEnum Refresh { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
		public virtual extern string FieldID { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
	}
	/// <summary>
	/// Same record shape as FormattedSearchesClass, except that GetByKey takes an int named
	/// lFormCode and this class declares no properties.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("97B3DA37-698B-4ED4-84E8-B8A110AEC25E")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class Forms1099Class : IForms1099, Forms1099
	{
		[System.Runtime.InteropServices.DispId(1)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void SaveToFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		/// <summary>
		/// pbstrFileName is In/Out by reference, so the string the caller passes may come back
		/// replaced; read the variable after the call if the name that was written matters.
		/// </summary>
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void SaveXML([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] ref string pbstrFileName);
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String GetAsXML();
		[System.Runtime.InteropServices.DispId(6)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool GetByKey([System.Runtime.InteropServices.In()] System.Int32 lFormCode);
		[System.Runtime.InteropServices.DispId(7)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern System.Int32 Add();
		[System.Runtime.InteropServices.DispId(8)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern System.Int32 Update();
		[System.Runtime.InteropServices.DispId(9)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern System.Int32 Remove();
	}
	/// <summary>
	/// Shares the ft prefix with FreightTypeForBolloEnum, whose ftStandard is also 0. C# keeps the
	/// two types distinct, but an int cast to the wrong one still compiles.
	/// </summary>
	[System.Runtime.InteropServices.Guid("1E15AAA0-A32A-4350-B4AA-26A4875BB6B1")]
	public enum FreightTypeEnum
	{
		ftShipping = 0,
		ftInsurance = 1,
		ftOther = 2
	}
	[System.Runtime.InteropServices.Guid("B0A05D8F-23D3-415F-9148-56647948A791")]
	public enum FreightTypeForBolloEnum
	{
		ftStandard = 0,
		ftBollo = 1
	}
	/// <summary>
	/// Rule data object moved as XML. Unlike the fixed-asset collection, the rule collection
	/// further down holds GLAccountAdvancedRuleParams elements, not this type.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("F77593FB-4650-4F2A-869F-341A03E9A9D1")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class GLAccountAdvancedRuleClass : IGLAccountAdvancedRule, GLAccountAdvancedRule
	{
		[System.Runtime.InteropServices.DispId(1)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String ToXMLString();
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String GetXMLSchema();
		[System.Runtime.InteropServices.DispId(4)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(5)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrXML);
	}
	/// <summary>
	/// Element type of GLAccountAdvancedRuleParamsCollectionClass: Item and Add both return this
	/// wrapper.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("AD70CA81-B2F7-423F-A904-FE0F57082DEE")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	public class GLAccountAdvancedRuleParamsClass : IGLAccountAdvancedRuleParams, GLAccountAdvancedRuleParams
	{
		[System.Runtime.InteropServices.DispId(1)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String ToXMLString();
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String GetXMLSchema();
		[System.Runtime.InteropServices.DispId(4)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(5)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrXML);
	}
	/// <summary>
	/// Enumerable list of GLAccountAdvancedRuleParams with the same default-member and enumerator
	/// arrangement as FixedAssetValuesParamsCollectionClass, and, like it, output-only XML.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.Guid("1AD8C2D7-8A0D-4CD4-9ED3-D03161535B59")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
	[System.Reflection.DefaultMember("Item")]
	public class GLAccountAdvancedRuleParamsCollectionClass : IGLAccountAdvancedRuleParamsCollection, GLAccountAdvancedRuleParamsCollection, System.Collections.IEnumerable
	{
		/// <summary>
		/// foreach (GLAccountAdvancedRuleParams p in list) works through the IEnumerator that this
		/// marshaler builds over the COM enumerator, with each element cast to the loop type.
		/// </summary>
		[System.Runtime.InteropServices.DispId(-4)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
		/// <summary>
		/// A string argument is sent as a VT_BSTR VARIANT and an int as VT_I4; which of these the
		/// collection accepts is decided on the COM side.
		/// </summary>
		[System.Runtime.InteropServices.DispId(0)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern GLAccountAdvancedRuleParams Item([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct), System.Runtime.InteropServices.In()] object vtIndex);
		/// <summary>
		/// Takes no arguments and returns the new GLAccountAdvancedRuleParams created by the COM
		/// collection.
		/// </summary>
		[System.Runtime.InteropServices.DispId(2)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
		public virtual extern GLAccountAdvancedRuleParams Add();
		/// <summary>
		/// Serialises the whole collection to one file in a single COM call.
		/// </summary>
		[System.Runtime.InteropServices.DispId(3)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr), System.Runtime.InteropServices.In()] string bstrFileName);
		[System.Runtime.InteropServices.DispId(4)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String ToXMLString();
		[System.Runtime.InteropServices.DispId(5)]
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
		public virtual extern System.String GetXMLSchema();
	}
}
