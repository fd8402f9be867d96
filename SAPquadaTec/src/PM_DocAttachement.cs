/*
 * Ties IPM_DocAttachement to the coclass PM_DocAttachementClass under the same IID and declares no
 * members.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [CoClassAttribute(typeof(PM_DocAttachementClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("ED62652D-EBC9-4CE8-8312-BA931EC0BB1A")]
    public interface PM_DocAttachement : IPM_DocAttachement {
    }
}
