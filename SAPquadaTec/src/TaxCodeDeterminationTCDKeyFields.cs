/*
 * Dual COM interface for a collection of key-field objects. Add creates a new element and returns
 * it, Item and Remove locate an element by an index passed as a VARIANT, and the collection writes
 * itself out as XML or returns its schema.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {
	[Guid("AAAB5A8D-74E8-467E-9E82-EECC5C899D4F")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	[System.Reflection.DefaultMemberAttribute("Item")]
	public  interface TaxCodeDeterminationTCDKeyFields: System.Collections.IEnumerable {
		/// <returns>SAPquadaTec.TaxCodeDeterminationTCDKeyField</returns>
		SAPquadaTec.TaxCodeDeterminationTCDKeyField Item(object vtIndex);
		/// <returns>SAPquadaTec.TaxCodeDeterminationTCDKeyField</returns>
		SAPquadaTec.TaxCodeDeterminationTCDKeyField Add();
		void ToXMLFile(string bstrFileName);
		/// <returns>String</returns>
		String ToXMLString();
		/// <returns>String</returns>
		String GetXMLSchema();
		void Remove(object vtIndex);

	}
}
