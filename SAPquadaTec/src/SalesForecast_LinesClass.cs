/*
 * Wraps a creatable COM object with three parameterless-or-int methods at dispatch IDs 6 to 8,
 * each run in the unmanaged object.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("8B560D21-5616-4D85-ACA9-BC8145B30A73")]
  public class SalesForecast_LinesClass : ISalesForecast_Lines, SalesForecast_Lines
  {
    /// <summary>
    /// LineNum has no marshalling attribute and crosses as a plain 32-bit integer.
    /// </summary>
    [DispId(6)]
    public extern virtual void SetCurrentLine(int LineNum);
    
    [DispId(7)]
    public extern virtual void Add();
    
    [DispId(8)]
    public extern virtual void Delete();
  }
}
