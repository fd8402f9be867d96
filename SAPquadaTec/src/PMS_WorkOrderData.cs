/*
 * Ties IPMS_WorkOrderData to the coclass PMS_WorkOrderDataClass under its IID; the work-order
 * collection returns this type.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [global::System.Runtime.InteropServices.GuidAttribute("DF2E4AC9-F6B2-40C4-BD24-64E94B7BF1CF")]
    [CoClassAttribute(typeof(PMS_WorkOrderDataClass))]
    public interface PMS_WorkOrderData : IPMS_WorkOrderData {
    }
}
