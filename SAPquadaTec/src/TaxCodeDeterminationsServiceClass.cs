/*
 * Creatable COM class that implements the service interfaces. Each extern member is carried out by
 * the COM object, with data objects crossing as IDispatch or interface pointers and strings as
 * BSTRs.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("4F0A05FF-FCE7-48C8-9F39-8768444639BF")]
	public class TaxCodeDeterminationsServiceClass : ITaxCodeDeterminationsService, TaxCodeDeterminationsService {
		/// <summary>
		/// The enum argument is passed as its integer value. The result is marshalled as IDispatch,
		/// so callers cast it to the data interface they need.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern Object GetDataInterface([In] SAPquadaTec.TaxCodeDeterminationsServiceDataInterfaces enumMSDI);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern Object GetDataInterfaceFromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern Object GetDataInterfaceFromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXMLString);

		/// <summary>
		/// The determination methods use dispatch IDs 10 to 14, separate from IDs 1 to 3 used by
		/// the data-interface factories.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(10)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern SAPquadaTec.TaxCodeDetermination GetTaxCodeDetermination([In, MarshalAs(UnmanagedType.Interface)] SAPquadaTec.TaxCodeDeterminationParams pITaxCodeDeterminationParams);

		/// <summary>
		/// The determination goes in as an interface pointer, and the TaxCodeDeterminationParams
		/// that comes back can be passed to GetTaxCodeDetermination or DeleteTaxCodeDetermination.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(11)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern SAPquadaTec.TaxCodeDeterminationParams AddTaxCodeDetermination([In, MarshalAs(UnmanagedType.Interface)] SAPquadaTec.TaxCodeDetermination pITaxCodeDetermination);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(12)]
		public virtual extern void UpdateTaxCodeDetermination([In, MarshalAs(UnmanagedType.Interface)] SAPquadaTec.TaxCodeDetermination pITaxCodeDetermination);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(13)]
		public virtual extern void DeleteTaxCodeDetermination([In, MarshalAs(UnmanagedType.Interface)] SAPquadaTec.TaxCodeDeterminationParams pITaxCodeDeterminationParams);

		/// <summary>
		/// Returns the params collection as an interface pointer, which callers can enumerate or
		/// index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(14)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern SAPquadaTec.TaxCodeDeterminationsParams GetTaxCodeDeterminationList();

	}
}
