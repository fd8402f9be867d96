/*
 * Declares a COM-imported record object: GetByKey loads it by an int code and returns a bool, Add,
 * Update and Remove return int results, and SaveToFile, SaveXML and GetAsXML export it as XML.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("3A1E1C0F-EEA6-43A5-893C-280A50D37410")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPPrioritiesClass : IBPPriorities, BPPriorities
	{
        [DispId(1)]
        public virtual extern void SaveToFile([In][MarshalAs(UnmanagedType.BStr)]string bstrFileName);

        /// <summary>
        /// The argument is an in-out BSTR passed by reference, so the caller's string is replaced
        /// by whatever the COM method writes back.
        /// </summary>
        [DispId(2)]
        public virtual extern void SaveXML([In, Out][MarshalAs(UnmanagedType.BStr)]ref string pbstrFileName);

        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetAsXML();

        [DispId(6)]
        public virtual extern bool GetByKey([In]int lCode);

        [DispId(7)]
        public virtual extern int Add();

        [DispId(8)]
        public virtual extern int Update();

        [DispId(9)]
        public virtual extern int Remove();
    }
}
