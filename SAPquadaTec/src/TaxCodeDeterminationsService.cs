/*
 * Dual COM interface of the tax code determination service. GetDataInterface, chosen by a
 * TaxCodeDeterminationsServiceDataInterfaces value, or its XML-file and XML-string forms, returns
 * an empty or loaded data object as IDispatch. AddTaxCodeDetermination takes a
 * TaxCodeDetermination and returns a TaxCodeDeterminationParams, and that params type is what
 * GetTaxCodeDetermination and DeleteTaxCodeDetermination accept. GetTaxCodeDeterminationList
 * returns a collection of these params.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {
	[Guid("160746D6-4C54-4607-B03F-B59AC0D05FA9")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	public  interface TaxCodeDeterminationsService {
		/// <returns>Object</returns>
		[return: MarshalAs(UnmanagedType.IDispatch)]
		Object GetDataInterface(SAPquadaTec.TaxCodeDeterminationsServiceDataInterfaces enumMSDI);
		/// <returns>Object</returns>
		[return: MarshalAs(UnmanagedType.IDispatch)]
		Object GetDataInterfaceFromXMLFile(string bstrFileName);
		/// <returns>Object</returns>
		[return: MarshalAs(UnmanagedType.IDispatch)]
		Object GetDataInterfaceFromXMLString(string bstrXMLString);
		/// <returns>SAPquadaTec.TaxCodeDetermination</returns>
		[return: MarshalAs(UnmanagedType.Interface)]
		SAPquadaTec.TaxCodeDetermination GetTaxCodeDetermination(SAPquadaTec.TaxCodeDeterminationParams pITaxCodeDeterminationParams);
		/// <returns>SAPquadaTec.TaxCodeDeterminationParams</returns>
		[return: MarshalAs(UnmanagedType.Interface)]
		SAPquadaTec.TaxCodeDeterminationParams AddTaxCodeDetermination(SAPquadaTec.TaxCodeDetermination pITaxCodeDetermination);
		/// <summary>
		/// Update takes the whole determination object rather than a params object and returns
		/// nothing.
		/// </summary>
		void UpdateTaxCodeDetermination(SAPquadaTec.TaxCodeDetermination pITaxCodeDetermination);
		void DeleteTaxCodeDetermination(SAPquadaTec.TaxCodeDeterminationParams pITaxCodeDeterminationParams);
		/// <returns>SAPquadaTec.TaxCodeDeterminationsParams</returns>
		[return: MarshalAs(UnmanagedType.Interface)]
		SAPquadaTec.TaxCodeDeterminationsParams GetTaxCodeDeterminationList();

	}
}
