/*
 * Ties IPMS_StageData to the coclass PMS_StageDataClass under the same IID; IPMS_StagesCollection
 * returns this type.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(PMS_StageDataClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("BD6834B8-9C20-48A9-914C-18D1B58FB618")]
    public interface PMS_StageData : IPMS_StageData {
    }
}
