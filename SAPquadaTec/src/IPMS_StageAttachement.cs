/*
 * Declares the dual COM interface for one stage attachment, with five BSTR-based members: three
 * take one string and return nothing, and two return a string. PMS_StageAttachement carries the
 * same members.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [ComImportAttribute()]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [global::System.Runtime.InteropServices.GuidAttribute("CEB3069C-EFC7-4191-8432-C00C2CECAEA7")]
    public interface IPMS_StageAttachement {
        
        /// <summary>
        /// DispIds 1 to 5 are the numbers that late-bound IDispatch callers use, so they must stay
        /// fixed.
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
