/*
 * Declares the dual COM collection of work orders. GetEnumerator backs foreach, the default member
 * Item takes a VARIANT index, Add returns a PMS_WorkOrderData, and three further members deal in
 * BSTR strings.
 */
namespace SAPquadaTec {
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// DefaultMemberAttribute names Item as the default member, matching its DispId 0.
    /// </summary>
    [ComImportAttribute()]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [DefaultMemberAttribute("Item")]
    [global::System.Runtime.InteropServices.GuidAttribute("58E8194C-72CA-4961-AF8A-13C5226540F6")]
    public interface IPMS_WorkOrdersCollection : IEnumerable {
        
        /// <summary>
        /// DISPID_NEWENUM (-4) together with the EnumeratorToEnumVariantMarshaler turns the COM
        /// enumerator into an IEnumerator, and FRestricted marks the member restricted in the type
        /// library.
        /// </summary>
        [DispIdAttribute(-4)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FRestricted)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        
        [DispIdAttribute(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PMS_WorkOrderData Item([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);
        
        [DispIdAttribute(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PMS_WorkOrderData Add();
        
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
