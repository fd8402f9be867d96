/*
 * Declares a COM-imported class that exposes only SetCurrentLine and Add, at dispatch IDs 2 and 3,
 * both run inside the COM object.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("578B1918-60ED-440F-9729-7C59AEE459E8")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPFiscalTaxIDClass : IBPFiscalTaxID, BPFiscalTaxID
	{
        [DispId(2)]
        public virtual extern void SetCurrentLine(int LineNum);

        [DispId(3)]
        public virtual extern void Add();
    }
}
