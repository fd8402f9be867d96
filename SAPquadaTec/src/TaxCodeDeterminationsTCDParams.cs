/*
 * Dual COM interface for a collection of TCD parameter objects. It offers enumeration,
 * VARIANT-indexed Item, Add, and XML output or schema, and has no Remove member.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	[Guid("6A7B39EE-5BC6-45BF-9562-BF539A7BE64D")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	[System.Reflection.DefaultMemberAttribute("Item")]
	public  interface TaxCodeDeterminationsTCDParams: System.Collections.IEnumerable {

		SAPquadaTec.TaxCodeDeterminationTCDParams Item(object vtIndex);

		SAPquadaTec.TaxCodeDeterminationTCDParams Add();

		void ToXMLFile(string bstrFileName);

		String ToXMLString();
		String GetXMLSchema();

	}
}
