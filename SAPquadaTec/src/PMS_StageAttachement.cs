/*
 * Binds IPMS_StageAttachement to the coclass PMS_StageAttachementClass under the same IID; the
 * collection's Item and Add return this type.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [CoClassAttribute(typeof(PMS_StageAttachementClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("CEB3069C-EFC7-4191-8432-C00C2CECAEA7")]
    public interface PMS_StageAttachement : IPMS_StageAttachement {
    }
}
