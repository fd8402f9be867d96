/*
 * Wraps a creatable COM object whose Add, Update and Remove return an int and whose GetByKey takes
 * an int key and returns a bool. Its XML members either write to a named file or return the text.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("3E6CC39D-A5A5-43E7-856E-4A1D4D97A77D")]
  [ClassInterface(ClassInterfaceType.None)]
  public class SalesForecastClass : ISalesForecast, SalesForecast
  {
    [DispId(5)]
    public extern virtual int Add();
    
    [DispId(6)]
    public extern virtual int Update();
    
    [DispId(7)]
    public extern virtual int Remove();
    
    [DispId(8)]
    public extern virtual bool GetByKey([In] int lID);
    
    /// <summary>
    /// FileName is [In, Out] by reference, so on return the caller's variable may hold a different
    /// string from the one passed in.
    /// </summary>
    [DispId(9)]
    public extern virtual void SaveXML([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);

    /// <summary>
    /// The dispatch IDs jump from 9 to 60; callers address members by these numbers, not by their
    /// order in the class.
    /// </summary>
    [DispId(60)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public extern virtual string GetAsXML();

    [DispId(61)]
    public extern virtual void SaveToFile([In, MarshalAs(UnmanagedType.BStr)] string FileName);
  }
}
