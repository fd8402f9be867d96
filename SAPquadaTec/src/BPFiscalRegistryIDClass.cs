/*
 * Declares a COM-imported record object: GetByKey looks it up by an int group code and returns a
 * bool, Add, Update and Remove return int results from the COM side, and three methods export it
 * as XML.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("F2BCB557-408E-4D6C-B46D-7E5517D939B2")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPFiscalRegistryIDClass : IBPFiscalRegistryID, BPFiscalRegistryID
	{
        [DispId(1)]
        public virtual extern void SaveToFile([In][MarshalAs(UnmanagedType.BStr)]string bstrFileName);

        /// <summary>
        /// The file name is passed by reference as an in-out BSTR, so any value the COM method
        /// writes back replaces the caller's string.
        /// </summary>
        [DispId(2)]
        public virtual extern void SaveXML([In, Out][MarshalAs(UnmanagedType.BStr)]ref string pbstrFileName);

        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetAsXML();

        [DispId(6)]
        public virtual extern bool GetByKey([In]int lGroupCode);

        [DispId(7)]
        public virtual extern int Add();

        [DispId(8)]
        public virtual extern int Update();

        [DispId(13)]
        public virtual extern int Remove();
    }
}
