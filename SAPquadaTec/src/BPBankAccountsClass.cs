/*
 * Exposes a creatable COM class to managed code: constructing BPBankAccountsClass makes the
 * runtime create the COM object named by the Guid, and every method call and property get or set
 * is forwarded to that object, since no member has a managed body. The integer attribute arguments
 * are enum values: 2 is TypeLibTypeFlags.FCanCreate and 0 is ClassInterfaceType.None.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("0C9CE0A9-AA16-4C81-A474-9D960E735AA5")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPBankAccountsClass : IBPBankAccounts, BPBankAccounts
	{
        /// <summary>
        /// SetCurrentLine is the only member that takes a line number, and the row properties below
        /// take no index, so whichever row they read or write is state held inside the COM object.
        /// </summary>
        [DispId(22)]
        public virtual extern void SetCurrentLine(int LineNum);

        [DispId(23)]
        public virtual extern void Add();

        [DispId(33)]
        public virtual extern void Delete();
        public virtual extern int Count { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; }
        public virtual extern string BankCode { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern string BPCode { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern string Branch { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern string Country { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
        public virtual extern string AccountNo { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] set; }
    }
}
