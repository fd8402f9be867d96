/*
 * Exposes a COM collection of AssetDocumentLine objects, holding no managed state and forwarding
 * each extern member to the COM object. Callers walk it with foreach or fetch an element through
 * Item with a VARIANT index. Add returns an AssetDocumentLine without taking one as input. The XML
 * members only write the collection out, since no FromXML member is declared here.
 */
namespace SAPquadaTec {


	   /// <summary>
	   /// Construction creates the COM object registered under this GUID, and DefaultMember points
	   /// default-member lookups at Item.
	   /// </summary>
	   [System.Runtime.InteropServices.ComImportAttribute()]
			[System.Runtime.InteropServices.GuidAttribute("01A34DC9-E150-4778-B025-782154806D35")]
      [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
      [System.Runtime.InteropServices.TypeLibTypeAttribute(
			System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
			[System.Reflection.DefaultMemberAttribute("Item")]
    public class AssetDocumentLineCollectionClass : 
                SAPquadaTec.IAssetDocumentLineCollection,
                SAPquadaTec.AssetDocumentLineCollection,
				System.Collections.IEnumerable
    {

      /// <summary>
      /// Dispatch ID -4 marks the enumerator, and EnumeratorToEnumVariantMarshaler adapts the COM
      /// IEnumVARIANT to the IEnumerator that the IEnumerable implementation returns. FRestricted
      /// hides the member from scripting clients.
      /// </summary>
      [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
      [System.Runtime.InteropServices.DispIdAttribute(-4)]
      [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler))]
			[System.Runtime.InteropServices.TypeLibFuncAttribute(
				System.Runtime.InteropServices.TypeLibFuncFlags.FRestricted)]
        public virtual extern System.Collections.IEnumerator GetEnumerator();

      /// <summary>
      /// Dispatch ID 0 is the value ID, so late-bound indexing lands on Item. The COM object
      /// decides what the VARIANT index may hold, and any failure it reports surfaces as an
      /// exception.
      /// </summary>
      [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
      [System.Runtime.InteropServices.DispIdAttribute(0)]
      [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
      public virtual extern SAPquadaTec.AssetDocumentLine Item([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs (System.Runtime.InteropServices.UnmanagedType.Struct)]object vtIndex);

	  [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
	  [System.Runtime.InteropServices.DispIdAttribute(2)]
	  [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
	  public virtual extern SAPquadaTec.AssetDocumentLine Add();

      [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
      [System.Runtime.InteropServices.DispIdAttribute(3)]
      public virtual extern void ToXMLFile([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);

      [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
      [System.Runtime.InteropServices.DispIdAttribute(4)]
      [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
      public virtual extern string ToXMLString();

      [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
      [System.Runtime.InteropServices.DispIdAttribute(5)]
      [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
      public virtual extern string GetXMLSchema();

	}

}
