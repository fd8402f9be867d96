/*
 * Ties IPMS_WorkOrdersCollection to the coclass PMS_WorkOrdersCollectionClass, sharing its IID and
 * adding no members.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [CoClassAttribute(typeof(PMS_WorkOrdersCollectionClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("58E8194C-72CA-4961-AF8A-13C5226540F6")]
    public interface PMS_WorkOrdersCollection : IPMS_WorkOrdersCollection {
    }
}
