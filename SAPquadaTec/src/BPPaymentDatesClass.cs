/*
 * Declares a COM-imported class whose SetCurrentLine, Add and Delete, at dispatch IDs 4 to 6, are
 * extern and run inside the COM object.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("727B34C7-DD01-4B31-9213-F5B02C5E3276")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPPaymentDatesClass : IBPPaymentDates, BPPaymentDates
	{
        [DispId(4)]
        public virtual extern void SetCurrentLine(int LineNum);

        [DispId(5)]
        public virtual extern void Add();

        [DispId(6)]
        public virtual extern void Delete();
    }
}
