/*
 * Dual COM interface for one key-field object. The object writes its state as XML to a file or a
 * string, returns its XML schema, and reloads its state from an XML file or string.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {
	[Guid("F9C58F13-BED8-47F4-8E37-7EE7A73085C9")]
	[InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)]
	[ComVisibleAttribute(true)]
	public  interface TaxCodeDeterminationTCDKeyField {
		void ToXMLFile(string bstrFileName);
		/// <returns>String</returns>
		String ToXMLString();
		/// <returns>String</returns>
		String GetXMLSchema();
		void FromXMLFile(string bstrFileName);
		void FromXMLString(string bstrXML);

	}
}
