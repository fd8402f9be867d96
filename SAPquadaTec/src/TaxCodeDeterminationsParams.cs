/*
 * Dual COM interface for a collection of TaxCodeDeterminationParams objects, and the type the
 * service's GetTaxCodeDeterminationList returns. It provides enumeration, VARIANT-indexed Item,
 * Add and XML output, but declares no Remove.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	[Guid("F70E7535-5198-421A-901B-B24969788F70")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	[System.Reflection.DefaultMemberAttribute("Item")]
	public  interface TaxCodeDeterminationsParams: System.Collections.IEnumerable {

		SAPquadaTec.TaxCodeDeterminationParams Item(object vtIndex);

		SAPquadaTec.TaxCodeDeterminationParams Add();

		void ToXMLFile(string bstrFileName);

		String ToXMLString();

		String GetXMLSchema();

	}
}
