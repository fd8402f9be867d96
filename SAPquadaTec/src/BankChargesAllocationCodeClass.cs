/*
 * Declares a COM-imported class that writes its object to XML as a file or a string, reads it back
 * from either, and returns its XML schema.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("D7CA14AD-9A60-48D8-857B-441F3102B1AC")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BankChargesAllocationCodeClass : IBankChargesAllocationCode, BankChargesAllocationCode
	{
        /// <summary>
        /// Every string on this class marshals as a BSTR, so a null managed string reaches COM as a
        /// null BSTR.
        /// </summary>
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
