/*
 * Wraps the creatable COM service that manages competitor setups.
 * GetSalesOpportunityCompetitorSetupList returns a collection of params objects; each one can be
 * passed to GetSalesOpportunityCompetitorSetup to fetch its setup or to
 * DeleteSalesOpportunityCompetitorSetup to remove it. AddSalesOpportunityCompetitorSetup takes a
 * setup and returns its params, and UpdateSalesOpportunityCompetitorSetup takes a setup. The
 * GetDataInterface methods return bare IDispatch objects built from an enum value or from XML.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("64D39F13-2594-4AE9-A4C1-E32EA143C3C7")]
  [ClassInterface(ClassInterfaceType.None)]
  public class SalesOpportunityCompetitorsSetupServiceClass : ISalesOpportunityCompetitorsSetupService, SalesOpportunityCompetitorsSetupService
  {
    /// <summary>
    /// The result comes back as an untyped IDispatch object, so the caller must cast it to the
    /// interface that fits the enum value passed in.
    /// </summary>
    [DispId(1)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    public extern virtual object GetDataInterface([In] SalesOpportunityCompetitorsSetupServiceDataInterfaces enumMSDI);
    
    /// <summary>
    /// As with GetDataInterface, the returned object is untyped and must be cast by the caller.
    /// </summary>
    [DispId(2)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    public extern virtual object GetDataInterfaceFromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
    
    [DispId(3)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    public extern virtual object GetDataInterfaceFromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXMLString);
    
    /// <summary>
    /// The params returned here are the same handle type that Get and Delete take later.
    /// </summary>
    [DispId(10)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public extern virtual SalesOpportunityCompetitorSetupParams AddSalesOpportunityCompetitorSetup([In, MarshalAs(UnmanagedType.Interface)] SalesOpportunityCompetitorSetup pISalesOpportunityCompetitorSetup);
    
    [DispId(11)]
    public extern virtual void UpdateSalesOpportunityCompetitorSetup([In, MarshalAs(UnmanagedType.Interface)] SalesOpportunityCompetitorSetup pISalesOpportunityCompetitorSetup);
    
    [DispId(12)]
    public extern virtual void DeleteSalesOpportunityCompetitorSetup([In, MarshalAs(UnmanagedType.Interface)] SalesOpportunityCompetitorSetupParams pISalesOpportunityCompetitorSetupParams);
    
    [DispId(13)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public extern virtual SalesOpportunityCompetitorSetup GetSalesOpportunityCompetitorSetup([In, MarshalAs(UnmanagedType.Interface)] SalesOpportunityCompetitorSetupParams pISalesOpportunityCompetitorSetupParams);
    
    /// <summary>
    /// Returns the params collection whose items feed Get and Delete; it can be enumerated with
    /// foreach.
    /// </summary>
    [DispId(14)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public extern virtual SalesOpportunityCompetitorSetupParamsCollection GetSalesOpportunityCompetitorSetupList();
  }
}
