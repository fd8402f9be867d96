/*
 * Picks the object GetDataInterface returns; members are numbered 0, 1 and 2 by position.
 */
namespace SAPquadaTec {

      [System.Runtime.InteropServices.GuidAttribute("9435CCE9-7BBF-416C-8780-402E50B69A5A")]
    public enum AssetDocumentServiceDataInterfaces
    {

        adsAssetDocument,

        adsAssetDocumentParamsCollection,

            adsAssetDocumentParams,
        }

}
