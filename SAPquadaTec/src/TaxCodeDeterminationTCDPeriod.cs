/*
 * Dual COM interface for one TCD period object. The object writes itself to XML, returns its XML
 * schema and reloads itself from an XML file or string.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	[Guid("6C821B85-5AA5-42C5-93E4-51156AC83C67")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	public  interface TaxCodeDeterminationTCDPeriod {
		void ToXMLFile(string bstrFileName);
		String ToXMLString();
		String GetXMLSchema();
		void FromXMLFile(string bstrFileName);
		void FromXMLString(string bstrXML);

	}
}
