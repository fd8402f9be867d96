/*
 * Declares a COM class that callers can create directly. Each method is an extern stub that the
 * runtime forwards, by its DispId, to the native object named by the Guid, so no managed code runs
 * here. The three GetDataInterface methods return an IDispatch object as object. They build it
 * from an enum choice, an XML file path or an XML string. GetTaxableDeliveries returns a typed
 * params collection, and PostServiceTax takes a single typed params object.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	[ClassInterface(ClassInterfaceType.None)]
	[Guid("2FA94E31-95AE-4F97-BD68-90E1DCC414F5")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class ServiceTaxPostingServiceClass : IServiceTaxPostingService, ServiceTaxPostingService
	{
		// Methods
		[DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterface([In] ServiceTaxPostingServiceDataInterfaces enumMSDI);
		[DispId(2)][return: MarshalAs(UnmanagedType.IDispatch)][MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern object GetDataInterfaceFromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		[DispId(3)][return: MarshalAs(UnmanagedType.IDispatch)][MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern object GetDataInterfaceFromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXMLString);
		[return: MarshalAs(UnmanagedType.Interface)][DispId(11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern ServiceTaxPostingParamsCollection GetTaxableDeliveries();
		/// <summary>
		/// The parameter is typed as the params interface rather than object, so an object from
		/// GetDataInterface has to be cast before it can be passed here.
		/// </summary>
		[DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void PostServiceTax([In, MarshalAs(UnmanagedType.Interface)] ServiceTaxPostingParams pIServiceTaxPostingParams);
	}
}
