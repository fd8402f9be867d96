/*
 * Declares the dual COM interface for a summary record: three members take one BSTR and return
 * nothing, and two return a BSTR. PMS_SummaryData shares its IID.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// The Guid is the COM IID this interface binds to, and PMS_SummaryData carries the same value.
    /// </summary>
    [ComImportAttribute()]
    [global::System.Runtime.InteropServices.GuidAttribute("011DEB6F-720D-455C-8A3A-976471272CD5")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IPMS_SummaryData {
        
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
