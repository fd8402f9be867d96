/*
 * Three status values numbered 0, 1 and 2 by declaration order.
 */
namespace SAPquadaTec
{
    [System.Runtime.InteropServices.GuidAttribute("197CF7A4-DDB6-455A-95E4-EBE88FDA426F")]
    public enum AssetDocumentStatusEnum
    {
            adsPosted,

         adsDraft,

            adsCancelled,
        }

}
