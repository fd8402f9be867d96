/*
 * Declares a COM-imported class with SetCurrentLine, Add and Delete at dispatch IDs 4, 5 and 8;
 * the gaps between IDs must match the type library.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("9091A78F-FCC8-4399-88F3-53E1631F100F")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPPaymentMethodsClass : IBPPaymentMethods, BPPaymentMethods
	{
        [DispId(4)]
        public virtual extern void SetCurrentLine(int LineNum);

        [DispId(5)]
        public virtual extern void Add();

        [DispId(8)]
        public virtual extern void Delete();
    }
}
