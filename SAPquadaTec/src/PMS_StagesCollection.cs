/*
 * Ties IPMS_StagesCollection to the coclass PMS_StagesCollectionClass, sharing its IID and adding
 * no members.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [CoClassAttribute(typeof(PMS_StagesCollectionClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("05023296-64A4-4613-9D0B-380E7239F5F8")]
    public interface PMS_StagesCollection : IPMS_StagesCollection {
    }
}
