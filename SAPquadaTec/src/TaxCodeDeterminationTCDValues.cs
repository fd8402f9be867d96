/*
 * Dual COM interface for a collection of TCD value objects. Add creates an element and returns it,
 * Item and Remove take a VARIANT index, and the collection writes itself to XML or returns its
 * schema.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	[Guid("F11B2268-4D06-4B34-A3B7-FBFD3AF7B500")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	[System.Reflection.DefaultMemberAttribute("Item")]
	public  interface TaxCodeDeterminationTCDValues: System.Collections.IEnumerable {
		SAPquadaTec.TaxCodeDeterminationTCDValue Item(object vtIndex);

		SAPquadaTec.TaxCodeDeterminationTCDValue Add();

		void ToXMLFile(string bstrFileName);

		String ToXMLString();

		String GetXMLSchema();

		void Remove(object vtIndex);

	}
}
