/*
 * Wraps a creatable COM object with SetCurrentLine and Add at dispatch IDs 7 and 8, each executed
 * by the unmanaged object.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [ComImport]
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("D48A6D0F-F063-4ED4-B1E1-59B6998EE91A")]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  public class SalesOpportunitiesInterestsClass : ISalesOpportunitiesInterests, SalesOpportunitiesInterests
  {
    /// <summary>
    /// These IDs differ from the sibling line classes, so each class's numbers must be kept as
    /// declared.
    /// </summary>
    [DispId(7)]
    public extern virtual void SetCurrentLine(int LineNum);
    
    [DispId(8)]
    public extern virtual void Add();
  }
}
