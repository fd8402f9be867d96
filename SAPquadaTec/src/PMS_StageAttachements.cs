/*
 * Pairs IPMS_StageAttachements with the coclass PMS_StageAttachementsClass, repeating its IID and
 * adding no members.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [global::System.Runtime.InteropServices.GuidAttribute("9840645C-66E6-4EEC-A628-2555066F12E7")]
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(PMS_StageAttachementsClass))]
    public interface PMS_StageAttachements : IPMS_StageAttachements {
    }
}
