/*
 * Wraps a creatable COM object exposing SetCurrentLine and Add at dispatch IDs 6 and 7.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("C3B4DABB-A057-4D70-AE0C-7ABD7A4254B0")]
  public class SalesOpportunitiesReasonsClass : ISalesOpportunitiesReasons, SalesOpportunitiesReasons
  {
    /// <summary>
    /// Add takes no arguments and returns nothing, so any result of the call stays inside the COM
    /// object.
    /// </summary>
    [DispId(6)]
    public extern virtual void SetCurrentLine(int LineNum);
    
    [DispId(7)]
    public extern virtual void Add();
  }
}
