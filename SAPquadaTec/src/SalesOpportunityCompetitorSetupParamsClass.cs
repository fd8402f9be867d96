/*
 * Wraps a creatable COM class whose instances act as handles in the competitor setup service: Add
 * returns one, Get and Delete take one, and the list collection holds them. Its own methods only
 * move strings in and out as BSTRs.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("BB7C303A-1C58-4718-98BA-318FBCDB3502")]
  [ClassInterface(ClassInterfaceType.None)]
  public class SalesOpportunityCompetitorSetupParamsClass : ISalesOpportunityCompetitorSetupParams, SalesOpportunityCompetitorSetupParams
  {
    /// <summary>
    /// Every string argument is [In] only, so the caller's variables are never changed.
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
