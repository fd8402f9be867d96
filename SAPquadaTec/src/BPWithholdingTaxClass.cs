/*
 * Declares a COM-imported class that exposes only SetCurrentLine and Add, at dispatch IDs 4 and 5,
 * both run by the COM object.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("740243E4-B946-4D50-94D9-7F7E3EC04FE9")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPWithholdingTaxClass : IBPWithholdingTax, BPWithholdingTax
	{
        [DispId(4)]
        public virtual extern void SetCurrentLine(int LineNum);

        [DispId(5)]
        public virtual extern void Add();
    }
}
