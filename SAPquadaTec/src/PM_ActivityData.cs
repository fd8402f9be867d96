/*
 * Ties IPM_ActivityData to the coclass PM_ActivityDataClass under its IID; the activity
 * collection's Item and Add return it.
 */
namespace SAPquadaTec {
    using System.Runtime.InteropServices;
    
    
    [CoClassAttribute(typeof(PM_ActivityDataClass))]
    [global::System.Runtime.InteropServices.GuidAttribute("D355A693-7082-4439-A101-025E75457C1F")]
    public interface PM_ActivityData : IPM_ActivityData {
    }
}
