/*
 * Wraps a creatable COM object exposing SetCurrentLine at dispatch ID 3 and Add at ID 4, both run
 * in the unmanaged object.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("C27CB0AA-2304-4D4E-B292-8ED9651F34A3")]
  public class SalesOpportunitiesCompetitionClass : ISalesOpportunitiesCompetition, SalesOpportunitiesCompetition
  {
    /// <summary>
    /// LineNum is an unattributed int and crosses as a 32-bit integer.
    /// </summary>
    [DispId(3)]
    public extern virtual void SetCurrentLine(int LineNum);
    
    [DispId(4)]
    public extern virtual void Add();
  }
}
