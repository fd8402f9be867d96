/*
 * Declares creatable COM classes through which .NET code reaches an unmanaged server: services,
 * data objects and collections of parameter objects for cash flow line items, category groups,
 * certificate series and change logs. No method has a managed body. Each is an extern InternalCall
 * that the runtime forwards to the COM object through the interface the class implements. A
 * service's GetDataInterface methods return data objects as plain objects, which can be filled
 * through FromXMLString or FromXMLFile and passed to the service's add, update, get or delete
 * calls. The GUIDs, DispIds and enum values must match the server's type library, or binding and
 * late-bound calls fail.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Reflection;

	/// <summary>
	/// TypeLibType 2 marks the class as creatable and ClassInterface 0 (None) exposes no class
	/// interface of its own. Callers work through ICashFlowLineItemsService, and the Guid is the
	/// CLSID the runtime activates when the class is constructed with new.
	/// </summary>
	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("F0DA88A7-72BE-4DF7-9A0A-05600C784DE8")]
	public class CashFlowLineItemsServiceClass : ICashFlowLineItemsService, CashFlowLineItemsService
	{
		/// <summary>
		/// The result is marshaled as IDispatch and typed object, so the caller must cast it to the
		/// interface it expects. A cast the COM object does not support throws
		/// InvalidCastException.
		/// </summary>
		[DispId(1)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual object GetDataInterface([In] CashFlowLineItemsServiceDataInterfaces enumMSDI);
		
		/// <summary>
		/// The file name crosses as a BSTR and the server reads the file itself, so a relative path
		/// is resolved by the server process, not by the caller.
		/// </summary>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual object GetDataInterfaceFromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Same as the file variant, but the XML text itself is passed as a BSTR; the returned
		/// object is again an untyped IDispatch.
		/// </summary>
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual object GetDataInterfaceFromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXMLString);
		
		/// <summary>
		/// Both the argument and the result cross as COM interface pointers. A failing HRESULT from
		/// the server surfaces as an exception rather than a null return.
		/// </summary>
		[DispId(10)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual CashFlowLineItem GetCashFlowLineItem([In] [MarshalAs(UnmanagedType.Interface)] CashFlowLineItemParams pICashFlowLineItemParams);
		
		/// <summary>
		/// Takes no argument and returns CashFlowLineItemsParams, a different type from the
		/// CashFlowLineItemParams argument of GetCashFlowLineItem.
		/// </summary>
		[DispId(11)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual CashFlowLineItemsParams GetCashFlowLineItemList();
	}

	/// <summary>
	/// Members take the implicit values 0, 1 and 2 in declaration order, and only that integer
	/// reaches the server. Reordering or inserting a member changes which object GetDataInterface
	/// returns.
	/// </summary>
	[Guid("78433743-22FB-4C89-B6FA-5687A34002B3")]
	public enum CashFlowLineItemsServiceDataInterfaces
	{
		cflisCashFlowLineItem,
		cflisCashFlowLineItemsParams,
		cflisCashFlowLineItemParams
	}

	/// <summary>
	/// Holds its state only through XML. The ToXML methods write it out, the FromXML methods load
	/// it, and GetXMLSchema returns the schema text as a string.
	/// </summary>
	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("22270B57-A677-4EC9-8672-1505C75F9C65")]
	public class CategoryGroupClass : ICategoryGroup, CategoryGroup
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string ToXMLString();
		
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string GetXMLSchema();
		
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}

	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("CF3B87B3-43BC-4263-BBEC-13F8B6E583B8")]
	[DefaultMember("Item")]
	public class CategoryGroupCollectionClass : ICategoryGroupCollection, CategoryGroupCollection, System.Collections.IEnumerable
	{
		/// <summary>
		/// DispId -4 is the standard new-enum slot and TypeLibFunc 1 marks the member restricted.
		/// The custom marshaler wraps the server's IEnumVARIANT in an IEnumerator so foreach works
		/// over the collection.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual System.Collections.IEnumerator GetEnumerator();
		
		/// <summary>
		/// DispId 0 is the default member, matching DefaultMember("Item"), so late-bound callers
		/// can index the collection without naming Item. The index crosses as a VARIANT, so the
		/// server decides which index types it accepts.
		/// </summary>
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual CategoryGroup Item([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);
		
		/// <summary>
		/// Takes no argument and returns the added element as a CategoryGroup interface.
		/// </summary>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual CategoryGroup Add();
		
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string ToXMLString();
		
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string GetXMLSchema();
		
		/// <summary>
		/// Uses the same VARIANT index as Item, so the index types Item accepts are the ones Remove
		/// will take.
		/// </summary>
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void Remove([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);
	}

	/// <summary>
	/// Carries the same five XML members and DispIds 1 to 5 as CategoryGroupClass. Instances are
	/// the argument of AddCertificateSeries and UpdateCertificateSeries and the result of
	/// GetCertificateSeries.
	/// </summary>
	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("2BDDDD4B-2399-48E0-A9E1-7BC3DE1324A0")]
	public class CertificateSeriesClass : ICertificateSeries, CertificateSeries
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string ToXMLString();
		
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string GetXMLSchema();
		
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}

	/// <summary>
	/// Its instances are returned by AddCertificateSeries and are the argument of
	/// GetCertificateSeries and DeleteCertificateSeries, so they are what links a stored series to
	/// later calls.
	/// </summary>
	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("6C88DC52-9869-4BB8-8DBB-C2F536138943")]
	public class CertificateSeriesParamsClass : ICertificateSeriesParams, CertificateSeriesParams
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string ToXMLString();
		
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string GetXMLSchema();
		
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}

	/// <summary>
	/// Unlike CategoryGroupCollectionClass, it declares no Remove and no FromXML methods. Its
	/// contents can only be read, appended to with Add or written out as XML.
	/// </summary>
	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("E097B000-F885-401A-A265-5E46F074A5F4")]
	[DefaultMember("Item")]
	public class CertificateSeriesParamsCollectionClass : ICertificateSeriesParamsCollection, CertificateSeriesParamsCollection, System.Collections.IEnumerable
	{
		/// <summary>
		/// Same enumeration hookup as the other collections: DispId -4 and the custom marshaler
		/// turn the server's enumerator into an IEnumerator.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual System.Collections.IEnumerator GetEnumerator();
		
		/// <summary>
		/// The default member at DispId 0, indexed by a VARIANT. Each item returned has the type
		/// that GetCertificateSeries and DeleteCertificateSeries take.
		/// </summary>
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual CertificateSeriesParams Item([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);
		
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual CertificateSeriesParams Add();
		
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string ToXMLString();
		
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string GetXMLSchema();
	}

	/// <summary>
	/// Groups the certificate series operations behind ICertificateSeriesService. DispIds 1 to 3
	/// repeat the data-interface methods of the cash flow service, and the operations proper start
	/// at 10.
	/// </summary>
	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("C4E7259B-2770-4451-9C0F-0757F5BE9FD7")]
	public class CertificateSeriesServiceClass : ICertificateSeriesService, CertificateSeriesService
	{
		/// <summary>
		/// The enum argument crosses as its integer value, and the result is an untyped IDispatch
		/// that must be cast before use.
		/// </summary>
		[DispId(1)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual object GetDataInterface([In] CertificateSeriesServiceDataInterfaces enumMSDI);
		
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual object GetDataInterfaceFromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual object GetDataInterfaceFromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXMLString);
		
		/// <summary>
		/// Sends a full CertificateSeries and gets back a CertificateSeriesParams, which is the
		/// type the get and delete calls take afterwards.
		/// </summary>
		[DispId(10)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual CertificateSeriesParams AddCertificateSeries([In] [MarshalAs(UnmanagedType.Interface)] CertificateSeries pICertificateSeries);
		
		/// <summary>
		/// Returns nothing, so any failure reported by the server arrives only as an exception
		/// raised from its HRESULT.
		/// </summary>
		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void UpdateCertificateSeries([In] [MarshalAs(UnmanagedType.Interface)] CertificateSeries pICertificateSeries);
		
		/// <summary>
		/// Takes the params object rather than the full series, for example one taken from
		/// GetCertificateSeriesList or returned by AddCertificateSeries.
		/// </summary>
		[DispId(12)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void DeleteCertificateSeries([In] [MarshalAs(UnmanagedType.Interface)] CertificateSeriesParams pICertificateSeriesParams);
		
		/// <summary>
		/// Turns a params object back into a full CertificateSeries, which can then be changed and
		/// passed to UpdateCertificateSeries.
		/// </summary>
		[DispId(13)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual CertificateSeries GetCertificateSeries([In] [MarshalAs(UnmanagedType.Interface)] CertificateSeriesParams pICertificateSeriesParams);
		
		/// <summary>
		/// Returns the collection class declared above, whose items can be passed to
		/// GetCertificateSeries or DeleteCertificateSeries.
		/// </summary>
		[DispId(14)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual CertificateSeriesParamsCollection GetCertificateSeriesList();
	}

	/// <summary>
	/// Values are 0, 1 and 2 by position. The order differs from the cash flow enum, where the
	/// plural params type is second and the single params type third, so values from one enum must
	/// not be passed to the other service.
	/// </summary>
	[Guid("E54D93A9-1FC0-4082-A4B5-4DC93731607A")]
	public enum CertificateSeriesServiceDataInterfaces
	{
		cssCertificateSeries,
		cssCertificateSeriesParamsCollection,
		cssCertificateSeriesParams
	}

	/// <summary>
	/// Another XML-only data object with DispIds 1 to 5, and the element type of
	/// ChangeLogDifferencesParamsClass.
	/// </summary>
	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("43A684B0-5463-4FD9-9F52-A2E57909EAF2")]
	public class ChangeLogDifferenceParamsClass : IChangeLogDifferenceParams, ChangeLogDifferenceParams
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string ToXMLString();
		
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string GetXMLSchema();
		
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}

	/// <summary>
	/// Like the certificate series params collection, it offers enumeration, an indexed Item, Add
	/// and XML output, but no Remove and no FromXML methods.
	/// </summary>
	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("45B16468-2569-43A8-A330-D6E7F5275CAD")]
	[DefaultMember("Item")]
	public class ChangeLogDifferencesParamsClass : IChangeLogDifferencesParams, ChangeLogDifferencesParams, System.Collections.IEnumerable
	{
		/// <summary>
		/// The standard new-enum member: restricted and marshaled to an IEnumerator for foreach.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(1)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual System.Collections.IEnumerator GetEnumerator();
		
		/// <summary>
		/// The default member; the VARIANT index is interpreted by the server.
		/// </summary>
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual ChangeLogDifferenceParams Item([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);
		
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual ChangeLogDifferenceParams Add();
		
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string ToXMLString();
		
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string GetXMLSchema();
	}

	/// <summary>
	/// An XML-only data object, loaded and read only through the five XML members at DispIds 1 to
	/// 5, with no service method in this namespace taking or returning it.
	/// </summary>
	[ComImport]
	[TypeLibType(((short)2))]
	[ClassInterface(((short)0))]
	[Guid("7C51D9D4-DDBA-4057-BC03-AEE13B22CD64")]
	public class ChangeLogParamsClass : IChangeLogParams, ChangeLogParams
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string ToXMLString();
		
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual string GetXMLSchema();
		
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}
}
