/*
 * Wraps the creatable COM class with the GUID below; every method is extern, so its work happens
 * in the unmanaged object and the managed class holds no state of its own.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("7600B22F-27E0-4CA3-A4AC-8131CE79F8C5")]
  public class SalesAppSettingParamsClass : ISalesAppSettingParams, SalesAppSettingParams
  {
    /// <summary>
    /// The same five dispatch IDs as in SalesAppSettingClass; the string arguments are [In] only,
    /// so nothing is copied back to the caller.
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
