/*
 * Exposes the COM service for asset documents, with no managed state and each extern member
 * forwarded to the COM object. Documents and their parameter objects flow in pairs: Add takes an
 * AssetDocument and returns an AssetDocumentParams, and Get takes an AssetDocumentParams and
 * returns an AssetDocument. Update takes a document, Delete and Cancel take parameters, and
 * GetList returns a parameters collection. The GetDataInterface members return late-bound
 * IDispatch objects that callers must cast before passing them to the typed members.
 */
namespace SAPquadaTec {


    /// <summary>
    /// Construction creates the COM object registered under this GUID, and FCanCreate marks the
    /// class as creatable.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
      [System.Runtime.InteropServices.GuidAttribute("68ACC8C8-A131-4176-A118-65E15B9A383D")]
      [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
      [System.Runtime.InteropServices.TypeLibTypeAttribute(
			System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	public class AssetDocumentServiceClass : 
                SAPquadaTec.IAssetDocumentService,
                SAPquadaTec.AssetDocumentService
    {
        /// <summary>
        /// enumMSDI is passed as its integer value, so
        /// AssetDocumentServiceDataInterfaces.adsAssetDocumentParams sends 2. The result is typed
        /// as object and must be cast to the interface the caller needs.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterface([System.Runtime.InteropServices.In()] SAPquadaTec.AssetDocumentServiceDataInterfaces enumMSDI);
  
        /// <summary>
        /// The file name crosses as a BSTR, and the result, like that of GetDataInterface, comes
        /// back as IDispatch, so its type is only settled by a cast.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLFile([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
  
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLString([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXMLString);
  
        /// <summary>
        /// Dispatch IDs jump from 3 to 10, giving the data-interface members and the document
        /// operations separate ranges. Late-bound callers depend on these exact numbers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern SAPquadaTec.AssetDocument Get([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] SAPquadaTec.AssetDocumentParams pIAssetDocumentParams);

        /// <summary>
        /// Add is the only member here that turns a document into a parameters object, which the
        /// caller can then hand to Get, Delete or Cancel.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern SAPquadaTec.AssetDocumentParams Add([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] SAPquadaTec.AssetDocument pIAssetDocument);

        /// <summary>
        /// Update returns nothing, so the caller learns of a rejected document only through an
        /// exception raised from a failing COM result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual extern void Update([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] SAPquadaTec.AssetDocument pIAssetDocument);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual extern void Delete([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] SAPquadaTec.AssetDocumentParams pIAssetDocumentParams);
 
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual extern void Cancel([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] SAPquadaTec.AssetDocumentParams pIAssetDocumentParams);

        /// <summary>
        /// GetList takes no filter and returns an AssetDocumentParamsCollection, whose elements
        /// have the AssetDocumentParams type that Get accepts.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern SAPquadaTec.AssetDocumentParamsCollection GetList();
	}

}
