/*
 * Wraps a creatable COM object keyed by an int OpprId, with write methods that return an int,
 * GetByKey returning a bool, and XML output to a file or a string.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("E7843EA1-A67D-4C9A-B61D-EABDE49D4692")]
  public class SalesOpportunitiesClass : ISalesOpportunities, SalesOpportunities
  {
    [DispId(1)]
    public extern virtual int Add();
    
    /// <summary>
    /// [In, Out] by reference: the COM side may replace the string held in the caller's variable.
    /// </summary>
    [DispId(2)]
    public extern virtual void SaveXML([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
    
    [DispId(3)]
    public extern virtual int Update();
    
    [DispId(4)]
    public extern virtual int Remove();
    
    /// <summary>
    /// Unlike the int-returning write methods, this returns a bool.
    /// </summary>
    [DispId(5)]
    public extern virtual bool GetByKey([In] int OpprId);
    
    /// <summary>
    /// Close returns an int like Add, Update and Remove; IDs 6 and 7 are skipped, and 59 and 60
    /// follow.
    /// </summary>
    [DispId(8)]
    public extern virtual int Close();

    [DispId(59)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public extern virtual string GetAsXML();

    [DispId(60)]
    public extern virtual void SaveToFile([In, MarshalAs(UnmanagedType.BStr)] string FileName);
  }
}
