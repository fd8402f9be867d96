/*
 * Ties IPM_ActivitiesCollection to the coclass PM_ActivitiesCollectionClass under the same IID,
 * with no members of its own.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [global::System.Runtime.InteropServices.CoClassAttribute(typeof(PM_ActivitiesCollectionClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("746C44B1-1D94-42D2-B0D3-0843911EB96D")]
    public interface PM_ActivitiesCollection : IPM_ActivitiesCollection {
    }
}
