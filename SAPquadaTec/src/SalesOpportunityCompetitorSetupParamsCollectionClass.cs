/*
 * Wraps a creatable COM collection of SalesOpportunityCompetitorSetupParams objects that managed
 * code can enumerate with foreach, index through Item, grow with Add, and write out as XML to a
 * file or a string.
 */
namespace SAPquadaTec
{
  using System;
  using System.Collections;
  using System.Reflection;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [DefaultMember("Item")]
  [Guid("2A1B975B-3697-472C-A9AA-57B400510C93")]
  public class SalesOpportunityCompetitorSetupParamsCollectionClass : ISalesOpportunityCompetitorSetupParamsCollection, SalesOpportunityCompetitorSetupParamsCollection, IEnumerable
  {
    /// <summary>
    /// DispId -4 is the standard COM new-enumerator ID; the custom marshaler turns the returned
    /// enumerator into an IEnumerator, which lets foreach walk the collection, and FRestricted
    /// hides the method from type browsers.
    /// </summary>
    [TypeLibFunc(TypeLibFuncFlags.FRestricted)]
    [DispId(-4)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    public extern virtual IEnumerator GetEnumerator();
    
    /// <summary>
    /// DispId 0 together with DefaultMember("Item") makes Item the default member; vtIndex is
    /// marshalled as a VARIANT, so the boxed value keeps its own type on the COM side.
    /// </summary>
    [DispId(0)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public extern virtual SalesOpportunityCompetitorSetupParams Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);
    
    /// <summary>
    /// Add returns the new params object, so the caller sets it through the returned reference.
    /// </summary>
    [DispId(2)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public extern virtual SalesOpportunityCompetitorSetupParams Add();
    
    [DispId(3)]
    public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
    
    [DispId(4)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public extern virtual string ToXMLString();
    
    [DispId(5)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public extern virtual string GetXMLSchema();
  }
}
