/*
 * Declares the dual COM collection of stage attachments. foreach walks it through GetEnumerator,
 * Item looks up one entry by a VARIANT index, Add returns a PMS_StageAttachement, and three BSTR
 * members cover the whole set.
 */
namespace SAPquadaTec {
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Because this interface is ComImport, declaration order fixes the vtable slots, so reordering
    /// members breaks early-bound calls.
    /// </summary>
    [ComImportAttribute()]
    [DefaultMemberAttribute("Item")]
    [global::System.Runtime.InteropServices.GuidAttribute("9840645C-66E6-4EEC-A628-2555066F12E7")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IPMS_StageAttachements : IEnumerable {
        
        /// <summary>
        /// DispId -4 is DISPID_NEWENUM, the id COM clients use to start enumeration.
        /// </summary>
        [TypeLibFuncAttribute(TypeLibFuncFlags.FRestricted)]
        [DispIdAttribute(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        
        [DispIdAttribute(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PMS_StageAttachement Item([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);
        
        [DispIdAttribute(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PMS_StageAttachement Add();
        
        [DispIdAttribute(3)]
        void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        
        [DispIdAttribute(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        
        [DispIdAttribute(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
    }
}
