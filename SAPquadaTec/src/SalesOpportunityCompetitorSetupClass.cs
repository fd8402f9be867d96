/*
 * Wraps the creatable COM class with the GUID below; its five extern methods pass file names or
 * XML text to the unmanaged object or return strings, all as BSTRs. Instances of this type are
 * what the competitor setup service adds, updates and returns.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("5CCE45B6-F63F-4CEE-9FF8-F05F0943C696")]
  public class SalesOpportunityCompetitorSetupClass : ISalesOpportunityCompetitorSetup, SalesOpportunityCompetitorSetup
  {
    /// <summary>
    /// Dispatch IDs 1 to 5 follow the same layout as the other XML-capable setting classes.
    /// </summary>
    [DispId(1)]
    public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
    
    [DispId(2)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public extern virtual string ToXMLString();
    
    [DispId(3)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public extern virtual string GetXMLSchema();
    
    [DispId(4)]
    public extern virtual void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
    
    [DispId(5)]
    public extern virtual void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
  }
}
