/*
 * Wraps a creatable COM object with SetCurrentLine and Add at dispatch IDs 3 and 4, both extern.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("0DA4D491-BDE7-4126-81E1-BCDA814B5332")]
  public class SalesOpportunitiesPartnersClass : ISalesOpportunitiesPartners, SalesOpportunitiesPartners
  {
    /// <summary>
    /// Dispatch calls depend on these exact IDs, which match those in SalesOpportunitiesLinesClass.
    /// </summary>
    [DispId(3)]
    public extern virtual void SetCurrentLine(int LineNum);
    
    [DispId(4)]
    public extern virtual void Add();
  }
}
