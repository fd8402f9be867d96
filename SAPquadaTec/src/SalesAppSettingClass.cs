/*
 * Binds a managed class to the COM object with the GUID below, so that new creates that unmanaged
 * object (FCanCreate marks it creatable) and every extern method runs inside it. The five methods
 * take a file name or XML text, or return a string, and all strings cross the boundary as BSTRs.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("5FFE0233-4333-4991-9C88-79AD298B6F48")]
  public class SalesAppSettingClass : ISalesAppSetting, SalesAppSetting
  {
    /// <summary>
    /// Late-bound callers reach these methods by dispatch IDs 1 to 5, so renumbering them breaks
    /// such calls.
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
