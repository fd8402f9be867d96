/*
 * Dual COM interface for one TCD parameter object, which moves its state to and from XML files or
 * strings and can report its XML schema.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	[Guid("DC933229-005B-40CA-B283-1B1EF7398DEA")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	public  interface TaxCodeDeterminationTCDParams {
		void ToXMLFile(string bstrFileName);
		String ToXMLString();
		String GetXMLSchema();
		void FromXMLFile(string bstrFileName);
		void FromXMLString(string bstrXML);

	}
}
