/*
 * Names PMS_OpenIssueDataClass as the coclass behind IPMS_OpenIssueData, repeats its IID and adds
 * no members.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [global::System.Runtime.InteropServices.GuidAttribute("B33EF8A3-F34F-4433-8B62-D3F977CA182E")]
    [CoClassAttribute(typeof(PMS_OpenIssueDataClass))]
    public interface PMS_OpenIssueData : IPMS_OpenIssueData {
    }
}
