/*
 * Declares a creatable COM class with five extern methods forwarded by DispId: ToXMLString and
 * ToXMLFile write XML, FromXMLString and FromXMLFile read it, and GetXMLSchema returns a schema
 * string. All strings cross the boundary as BSTR. The DispIds match those of the two
 * SingleUserConnection XML classes.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	[ClassInterface(ClassInterfaceType.None), Guid("EBCC9023-5BC9-4CA8-B28F-24E4E60F0965"), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class ShowDifferenceParamsClass : IShowDifferenceParams, ShowDifferenceParams
	{
		// Methods
		[DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		[DispId(5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
		[return: MarshalAs(UnmanagedType.BStr)][DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern string GetXMLSchema();
		[DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		[return: MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
		public virtual extern string ToXMLString();
	}
}
