/*
 * Declares the dual COM interface for one stage record. Every member passes text as a BSTR: three
 * take one string and two return a string, and PMS_StageData reuses this interface's IID.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [ComImportAttribute()]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [global::System.Runtime.InteropServices.GuidAttribute("BD6834B8-9C20-48A9-914C-18D1B58FB618")]
    public interface IPMS_StageData {
        
        /// <summary>
        /// The [In] attribute marks the string as passed one way, from caller to object.
        /// </summary>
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
