/*
 * Wraps a creatable COM object exposing SetCurrentLine at dispatch ID 3 and Add at ID 4.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("B9FED360-AD27-45E1-AB8A-714FB217B022")]
  public class SalesOpportunitiesLinesClass : ISalesOpportunitiesLines, SalesOpportunitiesLines
  {
    /// <summary>
    /// The int argument has no marshalling attribute and passes as a 32-bit integer.
    /// </summary>
    [DispId(3)]
    public extern virtual void SetCurrentLine(int LineNum);
    
    [DispId(4)]
    public extern virtual void Add();
  }
}
