/*
 * Links IPMS_OpenIssuesCollection to the coclass PMS_OpenIssuesCollectionClass under the same IID,
 * with no members of its own.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(PMS_OpenIssuesCollectionClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("691189A9-BD29-44F1-92A5-4802D7862C5E")]
    public interface PMS_OpenIssuesCollection : IPMS_OpenIssuesCollection {
    }
}
