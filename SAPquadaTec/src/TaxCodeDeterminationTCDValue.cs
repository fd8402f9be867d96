/*
 * Dual COM interface for one TCD value object. The object writes its state to an XML file or
 * string, returns its XML schema and reloads itself from XML.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {
	[Guid("393DDD4E-AA29-4A2A-8AA9-F3EA2C52C015")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	public  interface TaxCodeDeterminationTCDValue {
		void ToXMLFile(string bstrFileName);
		/// <returns>String</returns>
		String ToXMLString();
		/// <returns>String</returns>
		String GetXMLSchema();
		void FromXMLFile(string bstrFileName);
		void FromXMLString(string bstrXML);

	}
}
