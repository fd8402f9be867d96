/*
 * Dual COM interface for a collection of TCD period objects. Add creates an element and returns
 * it, Item and Remove locate elements by a VARIANT index, and the collection writes itself to XML.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	[Guid("E40893AF-B527-48C5-AC95-C00E82D870DA")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	[System.Reflection.DefaultMemberAttribute("Item")]
	public  interface TaxCodeDeterminationTCDPeriods: System.Collections.IEnumerable {

		SAPquadaTec.TaxCodeDeterminationTCDPeriod Item(object vtIndex);

		SAPquadaTec.TaxCodeDeterminationTCDPeriod Add();

		void ToXMLFile(string bstrFileName);

		String ToXMLString();

		String GetXMLSchema();

		void Remove(object vtIndex);

	}
}
