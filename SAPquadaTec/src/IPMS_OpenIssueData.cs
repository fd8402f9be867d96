/*
 * Declares the dual COM interface for one open-issue record. Three members take one BSTR argument
 * and return nothing, two take nothing and return a BSTR, and PMS_OpenIssueData exposes the same
 * members.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// With ComImport, the members bind to COM vtable slots in the order they are declared, so
    /// reordering them breaks early-bound calls.
    /// </summary>
    [ComImportAttribute()]
    [global::System.Runtime.InteropServices.GuidAttribute("B33EF8A3-F34F-4433-8B62-D3F977CA182E")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IPMS_OpenIssueData {
        
        [DispIdAttribute(1)]
        void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        
        [DispIdAttribute(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispIdAttribute(3)]
        string GetXMLSchema();
        
        [DispIdAttribute(4)]
        void FromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        
        [DispIdAttribute(5)]
        void FromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXML);
    }
}
