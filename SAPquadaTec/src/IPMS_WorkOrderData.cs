/*
 * Declares the dual COM interface for one work-order record. Its five members pass text as BSTR
 * strings: three take one argument and return nothing, two return a string, and PMS_WorkOrderData
 * exposes them under the same IID.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// FDual together with FDispatchable lets callers use either the vtable or IDispatch.
    /// </summary>
    [ComImportAttribute()]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [global::System.Runtime.InteropServices.GuidAttribute("DF2E4AC9-F6B2-40C4-BD24-64E94B7BF1CF")]
    public interface IPMS_WorkOrderData {
        
        [DispIdAttribute(1)]
        void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        
        [DispIdAttribute(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        
        [DispIdAttribute(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
        
        [DispIdAttribute(4)]
        void FromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        
        [DispIdAttribute(5)]
        void FromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXML);
    }
}
