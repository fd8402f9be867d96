/*
 * Ties IPMS_SummaryData to the coclass PMS_SummaryDataClass under the same IID, adding no members.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [CoClassAttribute(typeof(PMS_SummaryDataClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("011DEB6F-720D-455C-8A3A-976471272CD5")]
    public interface PMS_SummaryData : IPMS_SummaryData {
    }
}
