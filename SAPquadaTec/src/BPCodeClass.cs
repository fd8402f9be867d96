/*
 * Declares a COM-imported class that writes its object out as XML and loads it back: ToXMLFile and
 * ToXMLString write, FromXMLFile and FromXMLString read, and GetXMLSchema returns a schema as
 * text.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	/// <summary>
	/// TypeLibType 2 is FCanCreate, and ClassInterface 0 is None, so members are exposed only
	/// through the implemented interfaces.
	/// </summary>
	[TypeLibType((System.Int16)2)]
	[Guid("3026EE2A-44C8-433C-AE19-0C9EBD1C6285")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPCodeClass : IBPCode, BPCode
	{
        [DispId(1)]
        public virtual extern void ToXMLFile([In][MarshalAs(UnmanagedType.BStr)]string bstrFileName);

        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();

        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();

        [DispId(4)]
        public virtual extern void FromXMLFile([In][MarshalAs(UnmanagedType.BStr)]string bstrFileName);

        [DispId(5)]
        public virtual extern void FromXMLString([In][MarshalAs(UnmanagedType.BStr)]string bstrXML);
    }
}
