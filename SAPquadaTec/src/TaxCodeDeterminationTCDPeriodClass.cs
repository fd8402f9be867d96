/*
 * Creatable COM class that implements the period interfaces. Its extern InternalCall members have
 * no managed body and are carried out by the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	/// <summary>
	/// This GUID is the class ID the runtime uses to create the COM object when new is called.
	/// </summary>
	[ComImport]
	[Guid("9103B837-CE50-4C40-A8DE-6D5FD247C83F")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public class TaxCodeDeterminationTCDPeriodClass : ITaxCodeDeterminationTCDPeriod, TaxCodeDeterminationTCDPeriod {
		/// <summary>
		/// String arguments and results in these calls are converted to and from COM BSTRs, and
		/// [In] parameters are marshalled only toward the COM side.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern String ToXMLString();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern String GetXMLSchema();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		public virtual extern void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);

	}
}
