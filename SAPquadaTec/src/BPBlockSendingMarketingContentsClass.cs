/*
 * Declares a COM-imported class with no managed method bodies: Add, Delete and SetCurrentLine are
 * extern, so the runtime forwards each call to the COM object by dispatch ID.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("97294958-DB0F-4C0D-B1D1-1BD64C113E98")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPBlockSendingMarketingContentsClass : IBPBlockSendingMarketingContents, BPBlockSendingMarketingContents
	{
        [DispId(1)]
        public virtual extern void Add();

        [DispId(2)]
        public virtual extern void Delete();

        [DispId(3)]
        public virtual extern void SetCurrentLine(int LineNum);
    }
}
