/*
 * Eight document types numbered 0 to 7 by position, so adtAssetClassTransfer is 7, and inserting a
 * member renumbers every later one.
 */
namespace SAPquadaTec {


      [System.Runtime.InteropServices.GuidAttribute("23FDF62F-101A-464D-B265-89ABA5E80231")]
    public enum AssetDocumentTypeEnum
    {
        adtOrdinaryDepreciation,

         adtUnplannedDepreciation,

            adtSpecialDepreciation,

            adtAppreciation,

            adtAssetTransfer,

            adtSales,

            adtScrapping,

            adtAssetClassTransfer,
        }

}
