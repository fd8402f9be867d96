// Stand-in for the SAP Business One DI API: the enums its callers name. [V] gives the value a member has in the company tables.
// Object type numbers are those the company tables hold in ObjType (the project names 17 for oOrders, 190 for service contracts, 540000006 for purchase quotations);
// oUserObjectsMD is 206, the number a UDO definition's XML gives in /BOM/BO/AdmInfo/Object (GetBusinessObjectFromXML).
using System;
namespace SAPquadaTec
{
	/// <summary>
	/// Several enums, BoObjectTypes among them, keep fewer members than the DI API enum of the same
	/// name. The [V] attribute on a member gives the code Conv writes to and reads from the company
	/// tables. Members without [V] are stored by their number.
	/// </summary>
	[AttributeUsage(AttributeTargets.Field)] internal sealed class V : Attribute { internal readonly string S; internal V(string s) { S = s; } }

	public enum BoObjectTypes
	{
		oBusinessPartners = 2, oItems = 4, oInvoices = 13, oCreditNotes = 14, oDeliveryNotes = 15, oReturns = 16, oOrders = 17,
		oPurchaseInvoices = 18, oPurchaseCreditNotes = 19, oPurchaseDeliveryNotes = 20, oPurchaseReturns = 21, oPurchaseOrders = 22,
		oQuotations = 23, oInventoryGenEntry = 59, oInventoryGenExit = 60, oProductTrees = 66, oDrafts = 112, oPurchaseQuotations = 540000006,
		BoRecordset = 1001, oRecordSet, BoBridge, oUserTables, oUserFields, oUserKeys, oUserObjectsMD = 206, oUserPermissionTree = 1008,
		oQueryCategories, oUserQueries, oFormattedSearches, oCustomerEquipmentCards = 176, oServiceContracts = 190
	}
	public enum BoFieldTypes { [V("A")] db_Alpha, [V("M")] db_Memo, [V("N")] db_Numeric, [V("D")] db_Date, [V("B")] db_Float }
	public enum BoFldSubTypes
	{
		[V("")] st_None, [V("?")] st_Address, [V("#")] st_Phone, [V("T")] st_Time, [V("R")] st_Rate, [V("S")] st_Sum, [V("P")] st_Price,
		[V("Q")] st_Quantity, [V("%")] st_Percentage, [V("M")] st_Measurement, [V("B")] st_Link, [V("I")] st_Image
	}
	public enum BoYesNoEnum { [V("N")] tNO, [V("Y")] tYES }
	public enum BoItemTreeTypes { [V("N")] iNotATree, [V("S")] iSalesTree, [V("I")] iIngredient, [V("P")] iProductionTree, [V("A")] iAssemblyTree, [V("T")] iTemplateTree }
	public enum BoStatus { [V("O")] bost_Open, [V("C")] bost_Close }
	public enum BoWfTransOpt { wf_RollBack, wf_Commit }
	public enum BoXmlExportTypes { xet_ExportImportMode = 1 }
	public enum BoDataServerTypes { dst_MSSQL = 1, dst_MSSQL2005 = 4, dst_MSSQL2008 = 6, dst_MSSQL2012 = 7, dst_MSSQL2014 = 8, dst_HANADB = 9, dst_MSSQL2016 = 10 }
	public enum BoUTBTableType { bott_NoObject }
	public enum BoPermission { [V("N")] boper_None, [V("R")] boper_ReadOnly, [V("F")] boper_Full }
	public enum BoUPTOptions { [V("N")] bou_FullReadNone }
	public enum BoFormattedSearchActionEnum { [V("Q")] bofsaQuery }
	public enum BoMoneyPrecisionTypes { mpt_Price }
	public enum BoAddressType { [V("S")] bo_ShipTo, [V("B")] bo_BillTo }
	public enum BoContractTypes { [V("C")] ct_Customer, [V("I")] ct_ItemGroup, [V("S")] ct_SerialNumber }
	public enum BoSvcContractStatus { [V("A")] scs_Approved, [V("F")] scs_Frozen, [V("T")] scs_Terminated, [V("D")] scs_Draft }
	public enum BoServiceTypes { [V("R")] st_Regular }
	public enum DiscountGroupBaseObjectEnum { dgboItemGroups, dgboItemProperties, dgboManufacturer }
	public enum SeriesServiceDataInterfaces { ssdiSeries, ssdiDocumentTypeParams }
	public enum GeneralServiceDataInterfaces { gsGeneralData }
	public enum BoDocumentSubType { [V("--")] bod_None }
	public enum BoDocWhsUpdateTypes { [V("N")] dwh_No }
}
