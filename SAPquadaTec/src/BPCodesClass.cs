/*
 * Declares a COM-imported collection of BPCode objects: Item reads one by index, Add returns a
 * BPCode, and the whole collection can be written out as XML or described by its schema.
 */
namespace SAPquadaTec
{
	using System;
	using System.Reflection;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[DefaultMember("Item")]
	[Guid("CB6DE5B7-50B1-4068-A778-CD08EEA34DC4")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPCodesClass : IBPCodes, BPCodes, System.Collections.IEnumerable
	{
        /// <summary>
        /// DispId -4 is the COM new-enumerator slot; the custom marshaler wraps the returned COM
        /// enumerator as an IEnumerator so foreach works, and TypeLibFunc 1 marks the method
        /// restricted.
        /// </summary>
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [TypeLibFunc((System.Int16)1)]
        public virtual extern System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// DispId 0 makes Item the COM default member, matching DefaultMember("Item"); the index
        /// crosses to COM as a VARIANT.
        /// </summary>
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BPCode Item([In][MarshalAs(UnmanagedType.Struct)]object vtIndex);

        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BPCode Add();

        [DispId(3)]
        public virtual extern void ToXMLFile([In][MarshalAs(UnmanagedType.BStr)]string bstrFileName);

        [DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ToXMLString();

        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetXMLSchema();
    }
}
