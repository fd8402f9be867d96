using System.Runtime.InteropServices;

// Types this folder's files name but none declares; they need no member of them (CS0684: CoClass without ComImport, no GUIDs known).
#pragma warning disable CS0684
namespace SAPquadaTec
{
	/// <summary>
	/// Plain interfaces with no I-prefixed base and no attribute, like this one and the two after
	/// it, can serve as variable, parameter, field or generic argument types, and any class can
	/// implement them with an empty body. Calling a member through such a type fails to compile,
	/// because none is declared.
	/// </summary>
	public interface ActivityRecipient { }
	public interface ActivityRecipientList { }
	public interface ActivityRecipientListParams { }
	public interface ActivityRecipientListParamsCollection { }
	/// <summary>
	/// An enum with no named members still has int as its underlying type, and its default value 0
	/// is a valid value of it. A cast such as (ActivityRecipientListsServiceDataInterfaces)3
	/// compiles and keeps the number 3. Code that names a member of this enum does not compile.
	/// </summary>
	public enum ActivityRecipientListsServiceDataInterfaces { }
	[CoClass(typeof(ActivityStatusClass))] public interface ActivityStatus : IActivityStatus { }
	/// <summary>
	/// CoClassAttribute takes a Type, not a string. Renaming ActivitySubjectClass without changing
	/// this typeof argument is therefore a compile error here, not a failure that appears later at
	/// run time.
	/// </summary>
	[CoClass(typeof(ActivitySubjectClass))] public interface ActivitySubject : IActivitySubject { }
	[CoClass(typeof(ActivitySubjectParamsClass))] public interface ActivitySubjectParams : IActivitySubjectParams { }
	[CoClass(typeof(ActivitySubjectServiceClass))] public interface ActivitySubjectService : IActivitySubjectService { }
	/// <summary>
	/// Here the I-prefixed interface is declared on the line right before its plain partner. Both
	/// are empty, so a class that implements ActivitySubjectsParams also counts as
	/// IActivitySubjectsParams. The reverse does not hold: a class that implements only
	/// IActivitySubjectsParams cannot be passed where ActivitySubjectsParams is expected.
	/// </summary>
	public interface IActivitySubjectsParams { }
	[CoClass(typeof(ActivitySubjectsParamsClass))] public interface ActivitySubjectsParams : IActivitySubjectsParams { }
	public interface IActivityTypes { }
	[CoClass(typeof(ActivityTypesClass))] public interface ActivityTypes : IActivityTypes { }
	public interface IAdditionalExpenses { }
	[CoClass(typeof(AdditionalExpensesClass))] public interface AdditionalExpenses : IAdditionalExpenses { }
	public interface IAdminInfo { }
	/// <summary>
	/// The attribute stores AdminInfoClass in the metadata of AdminInfo. Reflection can read it
	/// back: typeof(AdminInfo).GetCustomAttributes(typeof(CoClassAttribute), false) returns the
	/// attribute, and its CoClass property gives that Type.
	/// </summary>
	[CoClass(typeof(AdminInfoClass))] public interface AdminInfo : IAdminInfo { }
	public interface IAdvancedGLAccountParams { }
	[CoClass(typeof(AdvancedGLAccountParamsClass))] public interface AdvancedGLAccountParams : IAdvancedGLAccountParams { }
	public interface IAdvancedGLAccountReturnParams { }
	[CoClass(typeof(AdvancedGLAccountReturnParamsClass))] public interface AdvancedGLAccountReturnParams : IAdvancedGLAccountReturnParams { }
	public interface IAlertManagement { }
	/// <summary>
	/// Empty interfaces still take part in run-time type tests. obj is AlertManagement is true only
	/// when the object's class implements AlertManagement, or derives from a class that does;
	/// implementing IAlertManagement alone is not enough.
	/// </summary>
	[CoClass(typeof(AlertManagementClass))] public interface AlertManagement : IAlertManagement { }
	public interface IAlertManagementDocument { }
	[CoClass(typeof(AlertManagementDocumentClass))] public interface AlertManagementDocument : IAlertManagementDocument { }
	/// <summary>
	/// ApprovalStage has no partner. The approval interfaces after it exist only under their
	/// I-prefixed names, with no plain-named interface and no [CoClass]. Code that uses these types
	/// must write the I-prefixed form.
	/// </summary>
	public interface ApprovalStage { }
	public interface IApprovalStageParams { }
	public interface IApprovalStages { }
	public interface IApprovalStagesParams { }
	public interface IApprovalStagesService { }
	public interface IApprovalTemplate { }
	public interface IApprovalTemplateDocument { }
	public interface IApprovalTemplateDocuments { }
	public interface IApprovalTemplateParams { }
	public interface IApprovalTemplateQueries { }
	public interface IApprovalTemplateQuery { }
	public interface IAssetDocument { }
	[CoClass(typeof(AssetDocumentClass))] public interface AssetDocument : IAssetDocument { }
	/// <summary>
	/// AssetDocumentAreaJournal is a lone plain interface, while the collection on the next two
	/// lines is a CoClass pair. The two are not linked by inheritance, so nothing at compile time
	/// ties the element type to the collection type.
	/// </summary>
	public interface AssetDocumentAreaJournal { }
	public interface IAssetDocumentAreaJournalCollection { }
	[CoClass(typeof(AssetDocumentAreaJournalCollectionClass))] public interface AssetDocumentAreaJournalCollection : IAssetDocumentAreaJournalCollection { }
	public interface IAssetDocumentLine { }
	[CoClass(typeof(AssetDocumentLineClass))] public interface AssetDocumentLine : IAssetDocumentLine { }
	public interface IAssetDocumentLineCollection { }
	[CoClass(typeof(AssetDocumentLineCollectionClass))] public interface AssetDocumentLineCollection : IAssetDocumentLineCollection { }
	public interface IAssetDocumentParams { }
	[CoClass(typeof(AssetDocumentParamsClass))] public interface AssetDocumentParams : IAssetDocumentParams { }
	public interface IAssetDocumentParamsCollection { }
	[CoClass(typeof(AssetDocumentParamsCollectionClass))] public interface AssetDocumentParamsCollection : IAssetDocumentParamsCollection { }
	public interface IAssetDocumentService { }
	[CoClass(typeof(AssetDocumentServiceClass))] public interface AssetDocumentService : IAssetDocumentService { }
	public interface IAssetGroup { }
	[CoClass(typeof(AssetGroupClass))] public interface AssetGroup : IAssetGroup { }
	public interface IAssetGroupParams { }
	[CoClass(typeof(AssetGroupParamsClass))] public interface AssetGroupParams : IAssetGroupParams { }
	public interface IAssetGroupParamsCollection { }
	[CoClass(typeof(AssetGroupParamsCollectionClass))] public interface AssetGroupParamsCollection : IAssetGroupParamsCollection { }
	public partial interface IBPBankAccounts { }
	/// <summary>
	/// IBPBankAccounts, on the line just above, is partial. Another partial interface
	/// IBPBankAccounts in this namespace and assembly would merge with it into one type, and every
	/// declaration of that name must then also say partial. BPBankAccounts on this line is not
	/// partial, so a second declaration of it would be a duplicate definition.
	/// </summary>
	[CoClass(typeof(BPBankAccountsClass))] public interface BPBankAccounts : IBPBankAccounts { }
	public interface IBPBlockSendingMarketingContents { }
	[CoClass(typeof(BPBlockSendingMarketingContentsClass))] public interface BPBlockSendingMarketingContents : IBPBlockSendingMarketingContents { }
	public interface IBPBranchAssignment { }
	[CoClass(typeof(BPBranchAssignmentClass))] public interface BPBranchAssignment : IBPBranchAssignment { }
	public interface IBPCode { }
	[CoClass(typeof(BPCodeClass))] public interface BPCode : IBPCode { }
	public interface IBPCodes { }
	[CoClass(typeof(BPCodesClass))] public interface BPCodes : IBPCodes { }
	public interface IBPFiscalRegistryID { }
	[CoClass(typeof(BPFiscalRegistryIDClass))] public interface BPFiscalRegistryID : IBPFiscalRegistryID { }
	public interface IBPFiscalTaxID { }
	[CoClass(typeof(BPFiscalTaxIDClass))] public interface BPFiscalTaxID : IBPFiscalTaxID { }
	public interface IBPPaymentDates { }
	[CoClass(typeof(BPPaymentDatesClass))] public interface BPPaymentDates : IBPPaymentDates { }
	public interface IBPPaymentMethods { }
	[CoClass(typeof(BPPaymentMethodsClass))] public interface BPPaymentMethods : IBPPaymentMethods { }
	public interface IBPPriorities { }
	[CoClass(typeof(BPPrioritiesClass))] public interface BPPriorities : IBPPriorities { }
	public interface IBPWithholdingTax { }
	[CoClass(typeof(BPWithholdingTaxClass))] public interface BPWithholdingTax : IBPWithholdingTax { }
	public interface IBankChargesAllocationCode { }
	[CoClass(typeof(BankChargesAllocationCodeClass))] public interface BankChargesAllocationCode : IBankChargesAllocationCode { }
	public interface IBankChargesAllocationCodeParams { }
	[CoClass(typeof(BankChargesAllocationCodeParamsClass))] public interface BankChargesAllocationCodeParams : IBankChargesAllocationCodeParams { }
	public interface IBankChargesAllocationCodesParams { }
	[CoClass(typeof(BankChargesAllocationCodesParamsClass))] public interface BankChargesAllocationCodesParams : IBankChargesAllocationCodesParams { }
	public interface IBankChargesAllocationCodesService { }
	[CoClass(typeof(BankChargesAllocationCodesServiceClass))] public interface BankChargesAllocationCodesService : IBankChargesAllocationCodesService { }
	public interface IBanks { }
	[CoClass(typeof(BanksClass))] public interface Banks : IBanks { }
	public interface IBarCode { }
	[CoClass(typeof(BarCodeClass))] public interface BarCode : IBarCode { }
	public interface IBarCodeParams { }
	[CoClass(typeof(BarCodeParamsClass))] public interface BarCodeParams : IBarCodeParams { }
	public interface IBarCodeParamsCollection { }
	[CoClass(typeof(BarCodeParamsCollectionClass))] public interface BarCodeParamsCollection : IBarCodeParamsCollection { }
	public interface IBarCodesService { }
	[CoClass(typeof(BarCodesServiceClass))] public interface BarCodesService : IBarCodesService { }
	public interface IBatchNumberDetail { }
	[CoClass(typeof(BatchNumberDetailClass))] public interface BatchNumberDetail : IBatchNumberDetail { }
	public interface IBatchNumberDetailParams { }
	[CoClass(typeof(BatchNumberDetailParamsClass))] public interface BatchNumberDetailParams : IBatchNumberDetailParams { }
	public interface IBatchNumberDetailsService { }
	[CoClass(typeof(BatchNumberDetailsServiceClass))] public interface BatchNumberDetailsService : IBatchNumberDetailsService { }
	public partial interface IBatchNumbers { }
	/// <summary>
	/// IBatchNumbers, just above, is partial in the same way as IBPBankAccounts. Any member that
	/// another part of it declares reaches BatchNumbers through the base list on this line, and
	/// classes implementing BatchNumbers then have to supply that member.
	/// </summary>
	[CoClass(typeof(BatchNumbersClass))] public interface BatchNumbers : IBatchNumbers { }
	public interface IBillOfExchangeTransaction { }
	[CoClass(typeof(BillOfExchangeTransactionClass))] public interface BillOfExchangeTransaction : IBillOfExchangeTransaction { }
	public interface IBillOfExchangeTransaction_Lines { }
	/// <summary>
	/// The underscore belongs to the identifier, both in the interface names and in the CoClass
	/// argument. BillOfExchangeTransaction_Lines and BillOfExchangeTransaction_LinesClass must
	/// therefore be written exactly like this wherever they are used.
	/// </summary>
	[CoClass(typeof(BillOfExchangeTransaction_LinesClass))] public interface BillOfExchangeTransaction_Lines : IBillOfExchangeTransaction_Lines { }
	public interface IBinLocationAttribute { }
	[CoClass(typeof(BinLocationAttributeClass))] public interface BinLocationAttribute : IBinLocationAttribute { }
	/// <summary>
	/// The three cash-flow interfaces before the service pair are plain, unpaired and inherit
	/// nothing. A value typed as CashFlowLineItem converts implicitly only to its own type and to
	/// object, unlike CashFlowLineItemsService, which also converts to ICashFlowLineItemsService.
	/// </summary>
	public interface CashFlowLineItem { }
	public interface CashFlowLineItemParams { }
	public interface CashFlowLineItemsParams { }
	public interface ICashFlowLineItemsService { }
	[CoClass(typeof(CashFlowLineItemsServiceClass))] public interface CashFlowLineItemsService : ICashFlowLineItemsService { }
	public interface ICategoryGroup { }
	[CoClass(typeof(CategoryGroupClass))] public interface CategoryGroup : ICategoryGroup { }
	public interface ICategoryGroupCollection { }
	[CoClass(typeof(CategoryGroupCollectionClass))] public interface CategoryGroupCollection : ICategoryGroupCollection { }
	public interface ICertificateSeries { }
	[CoClass(typeof(CertificateSeriesClass))] public interface CertificateSeries : ICertificateSeries { }
	public interface ICertificateSeriesParams { }
	[CoClass(typeof(CertificateSeriesParamsClass))] public interface CertificateSeriesParams : ICertificateSeriesParams { }
	public interface ICertificateSeriesParamsCollection { }
	[CoClass(typeof(CertificateSeriesParamsCollectionClass))] public interface CertificateSeriesParamsCollection : ICertificateSeriesParamsCollection { }
	public interface ICertificateSeriesService { }
	[CoClass(typeof(CertificateSeriesServiceClass))] public interface CertificateSeriesService : ICertificateSeriesService { }
	public interface IChangeLogDifferenceParams { }
	[CoClass(typeof(ChangeLogDifferenceParamsClass))] public interface ChangeLogDifferenceParams : IChangeLogDifferenceParams { }
	public interface IChangeLogDifferencesParams { }
	[CoClass(typeof(ChangeLogDifferencesParamsClass))] public interface ChangeLogDifferencesParams : IChangeLogDifferencesParams { }
	public interface IChangeLogParams { }
	[CoClass(typeof(ChangeLogParamsClass))] public interface ChangeLogParams : IChangeLogParams { }
	/// <summary>
	/// ColumnsPreferences and ColumnsPreferencesParams are unrelated to each other and to the
	/// FormPreferencesService pair further down. Sharing part of a name gives no inheritance or
	/// conversion between interfaces.
	/// </summary>
	public interface ColumnsPreferences { }
	public interface ColumnsPreferencesParams { }
	public interface ECMActionStatusData { }
	public interface ECMCodeParams { }
	/// <summary>
	/// EWBTransporter_Line stands alone, while the plural EWBTransporter_Lines below is a CoClass
	/// pair. The singular and plural names differ by one letter and are separate types.
	/// </summary>
	public interface EWBTransporter_Line { }
	public interface IEWBTransporter_Lines { }
	[CoClass(typeof(EWBTransporter_LinesClass))] public interface EWBTransporter_Lines : IEWBTransporter_Lines { }
	/// <summary>
	/// C# identifiers are case-sensitive, so this EcmAction family and the ECM-prefixed interfaces
	/// just above are distinct types. Writing ECMAction would not bind to this interface.
	/// </summary>
	public interface IEcmAction { }
	[CoClass(typeof(EcmActionClass))] public interface EcmAction : IEcmAction { }
	public interface IEcmActionDocParams { }
	[CoClass(typeof(EcmActionDocParamsClass))] public interface EcmActionDocParams : IEcmActionDocParams { }
	public interface IEcmActionLog { }
	[CoClass(typeof(EcmActionLogClass))] public interface EcmActionLog : IEcmActionLog { }
	public interface IEcmActionLogCollection { }
	[CoClass(typeof(EcmActionLogCollectionClass))] public interface EcmActionLogCollection : IEcmActionLogCollection { }
	public interface IEcmActionLogParams { }
	[CoClass(typeof(EcmActionLogParamsClass))] public interface EcmActionLogParams : IEcmActionLogParams { }
	public interface IEcmActionParams { }
	[CoClass(typeof(EcmActionParamsClass))] public interface EcmActionParams : IEcmActionParams { }
	public interface IElectronicCommunicationActionService { }
	[CoClass(typeof(ElectronicCommunicationActionServiceClass))] public interface ElectronicCommunicationActionService : IElectronicCommunicationActionService { }
	public interface IElectronicCommunicationActionsService { }
	[CoClass(typeof(ElectronicCommunicationActionsServiceClass))] public interface ElectronicCommunicationActionsService : IElectronicCommunicationActionsService { }
	/// <summary>
	/// EnhancedDiscountGroup and EnhancedDiscountGroupCollectionParams are plain and unpaired. Only
	/// the params and service names that follow have an I-prefixed base and a [CoClass].
	/// </summary>
	public interface EnhancedDiscountGroup { }
	public interface EnhancedDiscountGroupCollectionParams { }
	public interface IEnhancedDiscountGroupParams { }
	[CoClass(typeof(EnhancedDiscountGroupParamsClass))] public interface EnhancedDiscountGroupParams : IEnhancedDiscountGroupParams { }
	public interface IEnhancedDiscountGroupsService { }
	[CoClass(typeof(EnhancedDiscountGroupsServiceClass))] public interface EnhancedDiscountGroupsService : IEnhancedDiscountGroupsService { }
	public interface IExpenseTypeData { }
	[CoClass(typeof(ExpenseTypeDataClass))] public interface ExpenseTypeData : IExpenseTypeData { }
	public interface IExpenseTypeParams { }
	[CoClass(typeof(ExpenseTypeParamsClass))] public interface ExpenseTypeParams : IExpenseTypeParams { }
	public interface IExpenseTypeService { }
	[CoClass(typeof(ExpenseTypeServiceClass))] public interface ExpenseTypeService : IExpenseTypeService { }
	public interface IExtendedTranslation { }
	[CoClass(typeof(ExtendedTranslationClass))] public interface ExtendedTranslation : IExtendedTranslation { }
	public interface IExtendedTranslationParams { }
	[CoClass(typeof(ExtendedTranslationParamsClass))] public interface ExtendedTranslationParams : IExtendedTranslationParams { }
	public interface IExtendedTranslation_ItemLine { }
	[CoClass(typeof(ExtendedTranslation_ItemLineClass))] public interface ExtendedTranslation_ItemLine : IExtendedTranslation_ItemLine { }
	public interface IExtendedTranslation_ItemLines { }
	[CoClass(typeof(ExtendedTranslation_ItemLinesClass))] public interface ExtendedTranslation_ItemLines : IExtendedTranslation_ItemLines { }
	public interface IExtendedTranslation_ResultLine { }
	[CoClass(typeof(ExtendedTranslation_ResultLineClass))] public interface ExtendedTranslation_ResultLine : IExtendedTranslation_ResultLine { }
	public interface IFixedAssetEndBalance { }
	[CoClass(typeof(FixedAssetEndBalanceClass))] public interface FixedAssetEndBalance : IFixedAssetEndBalance { }
	public interface IFixedAssetItemsService { }
	[CoClass(typeof(FixedAssetItemsServiceClass))] public interface FixedAssetItemsService : IFixedAssetItemsService { }
	public interface IFixedAssetValues { }
	[CoClass(typeof(FixedAssetValuesClass))] public interface FixedAssetValues : IFixedAssetValues { }
	public interface IFixedAssetValuesParams { }
	[CoClass(typeof(FixedAssetValuesParamsClass))] public interface FixedAssetValuesParams : IFixedAssetValuesParams { }
	public interface IFixedAssetValuesParamsCollection { }
	[CoClass(typeof(FixedAssetValuesParamsCollectionClass))] public interface FixedAssetValuesParamsCollection : IFixedAssetValuesParamsCollection { }
	public interface IFormPreferencesService { }
	[CoClass(typeof(FormPreferencesServiceClass))] public interface FormPreferencesService : IFormPreferencesService { }
	public partial interface IFormattedSearches { }
	[CoClass(typeof(FormattedSearchesClass))] public partial interface FormattedSearches : IFormattedSearches { }
	/// <summary>
	/// IFormattedSearches and FormattedSearches, on the two lines just above, are both partial.
	/// Attributes from all parts of a partial type are combined, and CoClassAttribute does not
	/// allow more than one instance. A [CoClass] placed on another part of FormattedSearches would
	/// therefore be reported as a duplicate attribute.
	/// </summary>
	public interface IForms1099 { }
	[CoClass(typeof(Forms1099Class))] public interface Forms1099 : IForms1099 { }
	public interface IGLAccountAdvancedRule { }
	[CoClass(typeof(GLAccountAdvancedRuleClass))] public interface GLAccountAdvancedRule : IGLAccountAdvancedRule { }
	public interface IGLAccountAdvancedRuleParams { }
	[CoClass(typeof(GLAccountAdvancedRuleParamsClass))] public interface GLAccountAdvancedRuleParams : IGLAccountAdvancedRuleParams { }
	public interface IGLAccountAdvancedRuleParamsCollection { }
	[CoClass(typeof(GLAccountAdvancedRuleParamsCollectionClass))] public interface GLAccountAdvancedRuleParamsCollection : IGLAccountAdvancedRuleParamsCollection { }
	public interface IntegrationPackageConfigure { }
	public interface IIntegrationPackageParams { }
	[CoClass(typeof(IntegrationPackageParamsClass))] public interface IntegrationPackageParams : IIntegrationPackageParams { }
	public interface IIntegrationPackagesConfigureService { }
	[CoClass(typeof(IntegrationPackagesConfigureServiceClass))] public interface IntegrationPackagesConfigureService : IIntegrationPackagesConfigureService { }
	public interface IIntegrationPackagesParams { }
	[CoClass(typeof(IntegrationPackagesParamsClass))] public interface IntegrationPackagesParams : IIntegrationPackagesParams { }
	public interface IInternalReconciliation { }
	[CoClass(typeof(InternalReconciliationClass))] public interface InternalReconciliation : IInternalReconciliation { }
	public interface IInternalReconciliationBP { }
	[CoClass(typeof(InternalReconciliationBPClass))] public interface InternalReconciliationBP : IInternalReconciliationBP { }
	public interface IInternalReconciliationBPs { }
	[CoClass(typeof(InternalReconciliationBPsClass))] public interface InternalReconciliationBPs : IInternalReconciliationBPs { }
	public interface IInternalReconciliationOpenTrans { }
	[CoClass(typeof(InternalReconciliationOpenTransClass))] public interface InternalReconciliationOpenTrans : IInternalReconciliationOpenTrans { }
	public interface IInternalReconciliationOpenTransParams { }
	[CoClass(typeof(InternalReconciliationOpenTransParamsClass))] public interface InternalReconciliationOpenTransParams : IInternalReconciliationOpenTransParams { }
	public interface IInternalReconciliationOpenTransRow { }
	[CoClass(typeof(InternalReconciliationOpenTransRowClass))] public interface InternalReconciliationOpenTransRow : IInternalReconciliationOpenTransRow { }
	public interface IInternalReconciliationOpenTransRows { }
	[CoClass(typeof(InternalReconciliationOpenTransRowsClass))] public interface InternalReconciliationOpenTransRows : IInternalReconciliationOpenTransRows { }
	public interface IInternalReconciliationParams { }
	[CoClass(typeof(InternalReconciliationParamsClass))] public interface InternalReconciliationParams : IInternalReconciliationParams { }
	public interface IInternalReconciliationRow { }
	[CoClass(typeof(InternalReconciliationRowClass))] public interface InternalReconciliationRow : IInternalReconciliationRow { }
	/// <summary>
	/// The inventory-counting interfaces and the enum after them are all unpaired. Code can pass
	/// them around as types but cannot reach any member, and the enum has only numeric values
	/// obtained by casts.
	/// </summary>
	public interface InventoryCounting { }
	public interface InventoryCountingLine { }
	public interface InventoryCountingParams { }
	public interface InventoryCountingParamsCollection { }
	public interface InventoryCountingSerialNumber { }
	public enum InventoryCountingsServiceDataInterfaces { }
	public interface InventoryOpeningBalanceBatchNumber { }
	/// <summary>
	/// Names in this block keep their underscores and prefixes exactly as written. In every pair
	/// here, the I-prefixed name is the base interface and the plain name is the one that carries
	/// the [CoClass] attribute.
	/// </summary>
	public interface IPMC_SubprojectTypeData { }
	[CoClass(typeof(PMC_SubprojectTypeDataClass))] public interface PMC_SubprojectTypeData : IPMC_SubprojectTypeData { }
	public interface IPMC_SubprojectTypesCollection { }
	[CoClass(typeof(PMC_SubprojectTypesCollectionClass))] public interface PMC_SubprojectTypesCollection : IPMC_SubprojectTypesCollection { }
	public interface IPMC_TaskCollection { }
	[CoClass(typeof(PMC_TaskCollectionClass))] public interface PMC_TaskCollection : IPMC_TaskCollection { }
	public interface IPMC_TaskData { }
	[CoClass(typeof(PMC_TaskDataClass))] public interface PMC_TaskData : IPMC_TaskData { }
	public interface IPMS_ActivitiesCollection { }
	[CoClass(typeof(PMS_ActivitiesCollectionClass))] public interface PMS_ActivitiesCollection : IPMS_ActivitiesCollection { }
	public interface IPMS_ActivityData { }
	[CoClass(typeof(PMS_ActivityDataClass))] public interface PMS_ActivityData : IPMS_ActivityData { }
	/// <summary>
	/// The spelling Attachement is part of these identifiers and of their CoClass arguments.
	/// References to these types must match it character for character.
	/// </summary>
	public interface IPMS_DocAttachement { }
	[CoClass(typeof(PMS_DocAttachementClass))] public interface PMS_DocAttachement : IPMS_DocAttachement { }
	public interface IPMS_DocAttachements { }
	[CoClass(typeof(PMS_DocAttachementsClass))] public interface PMS_DocAttachements : IPMS_DocAttachements { }
	public interface IPMS_DocumentData { }
	[CoClass(typeof(PMS_DocumentDataClass))] public interface PMS_DocumentData : IPMS_DocumentData { }
	public interface IPMS_DocumentsCollection { }
	[CoClass(typeof(PMS_DocumentsCollectionClass))] public interface PMS_DocumentsCollection : IPMS_DocumentsCollection { }
	public interface IPM_DocAttachements { }
	[CoClass(typeof(PM_DocAttachementsClass))] public interface PM_DocAttachements : IPM_DocAttachements { }
	public interface IPM_DocumentData { }
	[CoClass(typeof(PM_DocumentDataClass))] public interface PM_DocumentData : IPM_DocumentData { }
	public interface IPM_DocumentsCollection { }
	[CoClass(typeof(PM_DocumentsCollectionClass))] public interface PM_DocumentsCollection : IPM_DocumentsCollection { }
	public interface IPM_OpenIssueData { }
	[CoClass(typeof(PM_OpenIssueDataClass))] public interface PM_OpenIssueData : IPM_OpenIssueData { }
	public interface IPM_OpenIssuesCollection { }
	[CoClass(typeof(PM_OpenIssuesCollectionClass))] public interface PM_OpenIssuesCollection : IPM_OpenIssuesCollection { }
	public interface IPM_ProjectDocumentData { }
	[CoClass(typeof(PM_ProjectDocumentDataClass))] public interface PM_ProjectDocumentData : IPM_ProjectDocumentData { }
	public interface IPM_ProjectDocumentParams { }
	[CoClass(typeof(PM_ProjectDocumentParamsClass))] public interface PM_ProjectDocumentParams : IPM_ProjectDocumentParams { }
	public interface IPM_StageAttachement { }
	[CoClass(typeof(PM_StageAttachementClass))] public interface PM_StageAttachement : IPM_StageAttachement { }
	public interface IPM_StageAttachements { }
	[CoClass(typeof(PM_StageAttachementsClass))] public interface PM_StageAttachements : IPM_StageAttachements { }
	public interface IPM_StageData { }
	[CoClass(typeof(PM_StageDataClass))] public interface PM_StageData : IPM_StageData { }
	public interface IPM_StagesCollection { }
	[CoClass(typeof(PM_StagesCollectionClass))] public interface PM_StagesCollection : IPM_StagesCollection { }
	public interface IPM_SubprojectDocumentData { }
	[CoClass(typeof(PM_SubprojectDocumentDataClass))] public interface PM_SubprojectDocumentData : IPM_SubprojectDocumentData { }
	/// <summary>
	/// The sales interfaces follow the paired shape throughout this block. A class written against
	/// the plain name, such as SalesForecast, can be used wherever ISalesForecast is expected.
	/// </summary>
	public interface ISalesAppSetting { }
	[CoClass(typeof(SalesAppSettingClass))] public interface SalesAppSetting : ISalesAppSetting { }
	public interface ISalesAppSettingParams { }
	[CoClass(typeof(SalesAppSettingParamsClass))] public interface SalesAppSettingParams : ISalesAppSettingParams { }
	public interface ISalesForecast { }
	[CoClass(typeof(SalesForecastClass))] public interface SalesForecast : ISalesForecast { }
	public interface ISalesForecast_Lines { }
	[CoClass(typeof(SalesForecast_LinesClass))] public interface SalesForecast_Lines : ISalesForecast_Lines { }
	public interface ISalesOpportunities { }
	[CoClass(typeof(SalesOpportunitiesClass))] public interface SalesOpportunities : ISalesOpportunities { }
	public interface ISalesOpportunitiesCompetition { }
	[CoClass(typeof(SalesOpportunitiesCompetitionClass))] public interface SalesOpportunitiesCompetition : ISalesOpportunitiesCompetition { }
	public interface ISalesOpportunitiesInterests { }
	[CoClass(typeof(SalesOpportunitiesInterestsClass))] public interface SalesOpportunitiesInterests : ISalesOpportunitiesInterests { }
	public interface ISalesOpportunitiesLines { }
	[CoClass(typeof(SalesOpportunitiesLinesClass))] public interface SalesOpportunitiesLines : ISalesOpportunitiesLines { }
	public interface ISalesOpportunitiesPartners { }
	[CoClass(typeof(SalesOpportunitiesPartnersClass))] public interface SalesOpportunitiesPartners : ISalesOpportunitiesPartners { }
	public interface ISalesOpportunitiesReasons { }
	[CoClass(typeof(SalesOpportunitiesReasonsClass))] public interface SalesOpportunitiesReasons : ISalesOpportunitiesReasons { }
	public interface ISalesOpportunityCompetitorSetup { }
	[CoClass(typeof(SalesOpportunityCompetitorSetupClass))] public interface SalesOpportunityCompetitorSetup : ISalesOpportunityCompetitorSetup { }
	public interface ISalesOpportunityCompetitorSetupParams { }
	[CoClass(typeof(SalesOpportunityCompetitorSetupParamsClass))] public interface SalesOpportunityCompetitorSetupParams : ISalesOpportunityCompetitorSetupParams { }
	public interface ISalesOpportunityCompetitorSetupParamsCollection { }
	[CoClass(typeof(SalesOpportunityCompetitorSetupParamsCollectionClass))] public interface SalesOpportunityCompetitorSetupParamsCollection : ISalesOpportunityCompetitorSetupParamsCollection { }
	public interface ISalesOpportunityCompetitorsSetupService { }
	[CoClass(typeof(SalesOpportunityCompetitorsSetupServiceClass))] public interface SalesOpportunityCompetitorsSetupService : ISalesOpportunityCompetitorsSetupService { }
	/// <summary>
	/// ServiceCallOrigin and its two params interfaces are plain and unpaired. Only
	/// ServiceCallOriginsService, after IServiceCallOriginsService, carries a [CoClass], so only
	/// that one has an I-prefixed form to convert to.
	/// </summary>
	public interface ServiceCallOrigin { }
	public interface ServiceCallOriginParams { }
	public interface ServiceCallOriginParamsCollection { }
	public interface IServiceCallOriginsService { }
	[CoClass(typeof(ServiceCallOriginsServiceClass))] public interface ServiceCallOriginsService : IServiceCallOriginsService { }
	public interface IServiceCallProblemSubType { }
	[CoClass(typeof(ServiceCallProblemSubTypeClass))] public interface ServiceCallProblemSubType : IServiceCallProblemSubType { }
	public interface IServiceCallProblemSubTypeParams { }
	[CoClass(typeof(ServiceCallProblemSubTypeParamsClass))] public interface ServiceCallProblemSubTypeParams : IServiceCallProblemSubTypeParams { }
	public interface IServiceCallProblemSubTypeParamsCollection { }
	[CoClass(typeof(ServiceCallProblemSubTypeParamsCollectionClass))] public interface ServiceCallProblemSubTypeParamsCollection : IServiceCallProblemSubTypeParamsCollection { }
	public interface IServiceCallProblemSubTypesService { }
	[CoClass(typeof(ServiceCallProblemSubTypesServiceClass))] public interface ServiceCallProblemSubTypesService : IServiceCallProblemSubTypesService { }
	public interface IServiceCallProblemType { }
	[CoClass(typeof(ServiceCallProblemTypeClass))] public interface ServiceCallProblemType : IServiceCallProblemType { }
	public interface IServiceCallProblemTypeParams { }
	[CoClass(typeof(ServiceCallProblemTypeParamsClass))] public interface ServiceCallProblemTypeParams : IServiceCallProblemTypeParams { }
	public interface IServiceCallProblemTypeParamsCollection { }
	[CoClass(typeof(ServiceCallProblemTypeParamsCollectionClass))] public interface ServiceCallProblemTypeParamsCollection : IServiceCallProblemTypeParamsCollection { }
	public interface IServiceCallProblemTypesService { }
	[CoClass(typeof(ServiceCallProblemTypesServiceClass))] public interface ServiceCallProblemTypesService : IServiceCallProblemTypesService { }
	public interface IServiceCallSchedulings { }
	[CoClass(typeof(ServiceCallSchedulingsClass))] public interface ServiceCallSchedulings : IServiceCallSchedulings { }
	public interface IServiceCallSolutionStatus { }
	[CoClass(typeof(ServiceCallSolutionStatusClass))] public interface ServiceCallSolutionStatus : IServiceCallSolutionStatus { }
	public interface IServiceCallSolutionStatusParams { }
	[CoClass(typeof(ServiceCallSolutionStatusParamsClass))] public interface ServiceCallSolutionStatusParams : IServiceCallSolutionStatusParams { }
	public interface IServiceCallSolutionStatusParamsCollection { }
	[CoClass(typeof(ServiceCallSolutionStatusParamsCollectionClass))] public interface ServiceCallSolutionStatusParamsCollection : IServiceCallSolutionStatusParamsCollection { }
	public interface IServiceCallSolutionStatusService { }
	[CoClass(typeof(ServiceCallSolutionStatusServiceClass))] public interface ServiceCallSolutionStatusService : IServiceCallSolutionStatusService { }
	public interface IServiceCallSolutions { }
	[CoClass(typeof(ServiceCallSolutionsClass))] public interface ServiceCallSolutions : IServiceCallSolutions { }
	public interface IServiceCallStatus { }
	[CoClass(typeof(ServiceCallStatusClass))] public interface ServiceCallStatus : IServiceCallStatus { }
	public interface IServiceCallStatusParams { }
	[CoClass(typeof(ServiceCallStatusParamsClass))] public interface ServiceCallStatusParams : IServiceCallStatusParams { }
	public interface IServiceCallStatusParamsCollection { }
	[CoClass(typeof(ServiceCallStatusParamsCollectionClass))] public interface ServiceCallStatusParamsCollection : IServiceCallStatusParamsCollection { }
	public interface IServiceCallStatusService { }
	[CoClass(typeof(ServiceCallStatusServiceClass))] public interface ServiceCallStatusService : IServiceCallStatusService { }
	public interface IServiceCallType { }
	[CoClass(typeof(ServiceCallTypeClass))] public interface ServiceCallType : IServiceCallType { }
	public interface IServiceCallTypeParams { }
	[CoClass(typeof(ServiceCallTypeParamsClass))] public interface ServiceCallTypeParams : IServiceCallTypeParams { }
	/// <summary>
	/// ServiceTaxPostingParams and its collection are plain, while the service on the next lines is
	/// paired. Types that merely share a prefix do not convert to one another.
	/// </summary>
	public interface ServiceTaxPostingParams { }
	public interface ServiceTaxPostingParamsCollection { }
	public interface IServiceTaxPostingService { }
	[CoClass(typeof(ServiceTaxPostingServiceClass))] public interface ServiceTaxPostingService : IServiceTaxPostingService { }
	public interface IShippingTypes { }
	[CoClass(typeof(ShippingTypesClass))] public interface ShippingTypes : IShippingTypes { }
	public interface IShowDifferenceParams { }
	[CoClass(typeof(ShowDifferenceParamsClass))] public interface ShowDifferenceParams : IShowDifferenceParams { }
	/// <summary>
	/// Because every interface in the SingleUserConnection trio is empty, a test class implementing
	/// all three needs no method bodies at all.
	/// </summary>
	public interface ISingleUserConnection { }
	[CoClass(typeof(SingleUserConnectionClass))] public interface SingleUserConnection : ISingleUserConnection { }
	public interface ISingleUserConnectionParams { }
	[CoClass(typeof(SingleUserConnectionParamsClass))] public interface SingleUserConnectionParams : ISingleUserConnectionParams { }
	public interface ISingleUserConnectionService { }
	[CoClass(typeof(SingleUserConnectionServiceClass))] public interface SingleUserConnectionService : ISingleUserConnectionService { }
	public interface ISpecialPrices { }
	[CoClass(typeof(SpecialPricesClass))] public interface SpecialPrices : ISpecialPrices { }
	public interface ISpecialPricesDataAreas { }
	[CoClass(typeof(SpecialPricesDataAreasClass))] public interface SpecialPricesDataAreas : ISpecialPricesDataAreas { }
	public interface ISpecialPricesQuantityAreas { }
	[CoClass(typeof(SpecialPricesQuantityAreasClass))] public interface SpecialPricesQuantityAreas : ISpecialPricesQuantityAreas { }
	/// <summary>
	/// TaxCodeDetermination and TaxCodeDeterminationParams are plain and unpaired, while the TCD
	/// interfaces after them exist only under I-prefixed names. The two groups share no
	/// inheritance, so a TaxCodeDetermination value cannot be used where
	/// ITaxCodeDeterminationTCDParams is expected.
	/// </summary>
	public interface TaxCodeDetermination { }
	public interface TaxCodeDeterminationParams { }
	public interface ITaxCodeDeterminationTCDKeyField { }
	public interface ITaxCodeDeterminationTCDKeyFields { }
	public interface ITaxCodeDeterminationTCDParams { }
	public interface ITaxCodeDeterminationTCDPeriod { }
	public interface ITaxCodeDeterminationTCDPeriods { }
	public interface ITaxCodeDeterminationTCDValue { }
	public interface ITaxCodeDeterminationTCDValues { }
	public interface ITaxCodeDeterminationsParams { }
	public interface ITaxCodeDeterminationsService { }
	public interface ITaxCodeDeterminationsTCDParams { }
	/// <summary>
	/// The last five interfaces use the WTD prefix as written and have no base and no attribute. If
	/// a member is later added to any of them, every class that implements that interface must then
	/// supply the member.
	/// </summary>
	public interface WTDBP { }
	public interface WTDCodeParams { }
	public interface WTDEffectiveDate { }
	public interface WTDFreight { }
	public interface WTDItem { }
}
