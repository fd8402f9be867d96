/*
 * Declares a creatable COM class whose extern methods the runtime forwards by DispId. The
 * signatures imply this order of calls: obtain a SingleUserConnectionParams object, pass it to
 * Get, and receive a SingleUserConnection. That object can then be passed back to Update. The
 * GetDataInterface methods build either kind of object from an enum value, a file or an XML
 * string, and return it as IDispatch.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	[Guid("86E75047-72D0-4735-96B3-0ADB2962A078"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport, ClassInterface(ClassInterfaceType.None)]
	public class SingleUserConnectionServiceClass : ISingleUserConnectionService, SingleUserConnectionService
	{
		// Methods
		[DispId(11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void Update([In, MarshalAs(UnmanagedType.Interface)] SingleUserConnection pISingleUserConnection);
		[return: MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
		public virtual extern SingleUserConnection Get([In, MarshalAs(UnmanagedType.Interface)] SingleUserConnectionParams pISingleUserConnectioParams);
		[DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXMLString);
		/// <summary>
		/// An enumMSDI of 0 gives a params object and 1 gives a connection object. The result is
		/// typed object, so it must be cast before Get or Update will accept it.
		/// </summary>
		[DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterface([In] SingleUserConnectionServiceDataInterfaces enumMSDI);
		[return: MarshalAs(UnmanagedType.IDispatch)][DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern object GetDataInterfaceFromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
	}
}
