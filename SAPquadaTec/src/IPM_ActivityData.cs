/*
 * Declares the dual COM interface for one activity record, whose members trade text as BSTR
 * strings. Three take one argument and return nothing, two take none and return a string, and
 * PM_ActivityData extends the interface unchanged.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [ComImportAttribute()]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [global::System.Runtime.InteropServices.GuidAttribute("D355A693-7082-4439-A101-025E75457C1F")]
    public interface IPM_ActivityData {
        
        /// <summary>
        /// Each DispId fixes the number that IDispatch callers use for that member.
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
