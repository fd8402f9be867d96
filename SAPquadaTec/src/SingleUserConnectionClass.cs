/*
 * Declares a creatable COM class with the same five XML methods and the same DispIds as
 * ShowDifferenceParamsClass, each forwarded to the native object named by this Guid. It implements
 * the SingleUserConnection interface, which is what SingleUserConnectionServiceClass.Get returns
 * and Update takes. An instance can therefore be filled from XML before it is passed to Update.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	[TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("0DC5E4C0-EE1D-4E25-8ED3-D4833C253BEA"), ClassInterface(ClassInterfaceType.None), ComImport]
	public class SingleUserConnectionClass : ISingleUserConnection, SingleUserConnection
	{
		// Methods
		[DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
		public virtual extern void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
		[return: MarshalAs(UnmanagedType.BStr)][DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern string GetXMLSchema();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
		public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		[DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();
	}
}
