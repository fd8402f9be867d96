namespace SAPquadaTec
{
	
	
	/// <summary>
	/// Defines how to generate electronic document relating to this action
	/// </summary>
	[global::System.Runtime.InteropServices.GuidAttribute("603D4B59-47CA-4B2F-877D-3AF65CF0F5F3")]
	public enum EcmActionGenerationTypeEnum
	{
		
		/// <summary>
		/// Action not relevant to a document
		/// </summary>
		lgtNotRelevant = 1,
		
		/// <summary>
		/// Document will be generated later
		/// </summary>
		lgtGenerateLater = 2,
		
		/// <summary>
		/// Generate document
		/// </summary>
		lgtGenerate = 3,
	}
	
	/// <summary>
	/// Defines the types of action log.
	/// </summary>
	[global::System.Runtime.InteropServices.GuidAttribute("BACC498E-D560-4099-A039-474156969150")]
	public enum EcmActionLogTypeEnum
	{
		
		/// <summary>
		/// Log of sending the ECM action
		/// </summary>
		altSend = 1,
		
		/// <summary>
		/// Log of receiving the ECM action
		/// </summary>
		altReceive = 2,
		
		/// <summary>
		/// Log of importing data returned by the destination of the ECM action
		/// </summary>
		altImport = 3,
		
		/// <summary>
		/// Log of a note
		/// </summary>
		altNote = 4,
		
		/// <summary>
		/// Log of a warning
		/// </summary>
		altWarning = 5,
		
		/// <summary>
		/// Log of an issue
		/// </summary>
		altError = 6,
	}
	
	/// <summary>
	/// Defines how to retrieve documents of this ECM action type (When Period Type = aptIgnore)
	/// </summary>
	[global::System.Runtime.InteropServices.GuidAttribute("70884E34-135E-421D-B1EB-667BF034F312")]
	public enum EcmActionPeriodTypeEnum
	{
		
		/// <summary>
		/// Ignore period when searching relevant documents
		/// </summary>
		aptIgnore = 0,
		
		/// <summary>
		/// Use period that is defined for a year only
		/// </summary>
		aptYear = 1,
		
		/// <summary>
		/// Use period that is defined for a quarter in a year
		/// </summary>
		aptQuarter = 2,
		
		/// <summary>
		/// Use period that is defined for a month in a year
		/// </summary>
		aptMonth = 3,
		
		/// <summary>
		/// Use period that is defined by an accounting date range (From..To)
		/// </summary>
		aptDateRange = 4,
	}
	
	/// <summary>
	/// Defines the various status values that document can get in relation to its ECM type of action handling
	/// </summary>
	[global::System.Runtime.InteropServices.GuidAttribute("A4DCFAE2-2D49-4197-BE69-B0FF590F87EA")]
	public enum EcmActionStatusEnum
	{
		
		/// <summary>
		/// New document, was not sent yet
		/// </summary>
		lasNew = 1,
		
		/// <summary>
		/// Waiting for reply
		/// </summary>
		lasPending = 2,
		
		/// <summary>
		/// Action ended with error
		/// </summary>
		lasError = 3,
		
		/// <summary>
		/// Action successful
		/// </summary>
		lasOK = 4,
		
		/// <summary>
		/// Document was transmited but action failed
		/// </summary>
		lasSent = 5,
		
		/// <summary>
		/// Action reported document error
		/// </summary>
		lasDocError = 6,
		
		/// <summary>
		/// Not used at this version
		/// </summary>
		lasWaiting = 7,
		
		/// <summary>
		/// Document was authorized by tax authority (only for Federal action type)
		/// </summary>
		lasAuthorized = 8,
		
		/// <summary>
		/// Not used at this version
		/// </summary>
		lasInProcess = 9,
		
		/// <summary>
		/// Document was rejected by tax authotity (only for Federal action type)
		/// </summary>
		lasRejected = 10,
		
		/// <summary>
		/// Document was denied by tax authority (only for Federal action type)
		/// </summary>
		lasDenied = 11,
		
		/// <summary>
		/// Not used at this version
		/// </summary>
		lasCanceled = 12,
		
		/// <summary>
		/// Not used at this version
		/// </summary>
		lasAborted = 13,
		
		/// <summary>
		/// Not used at this version
		/// </summary>
		lasQueued = 14,
		
		/// <summary>
		/// Disregarding future via importing 
		/// </summary>
		lasImported = 15,
	}
	
	/// <summary>
	/// Defines the types of electronic generation and sending actions.
	/// </summary>
	[global::System.Runtime.InteropServices.GuidAttribute("A85622FB-9833-429B-84F6-60F752E2182A")]
	public enum EcmActionTypeEnum
	{
		
		/// <summary>
		/// Regular parameteres setup action: grants user/users authorisation to create elecronic reports, for example - add/remove users from the 'Electronic Tax The B.P' screen of 'Periodical data for contingency' screen accessed via the 'System Initialisation' ---> 'contingency' menu command
		/// </summary>
		latSetup = 1,
		
		/// <summary>
		/// Report action: It generates a report and stops. The action is applied via the 'Periodical data for contingency' screen accessed via the 'System Initialisation ---> 'contingency' menu command here you can choose the report you wish to create and customize its period, but does not perform the send function (You will need to send the produced file by other means like an Internet portal etc'
		/// </summary>
		latReport = 2,
		
		/// <summary>
		/// Invoice document action: It generates an invoice document to be sent to BP. This action is applied After the action is applied when creating an AR invoice document or when running the generation process option from the Electronic Tax wizard via the 'Accounting ---> Control of bookkeeping parameters ---> Periodical data for contingency' screen - here you should indicate the applicable period for which the invoice/s should be sent'
		/// </summary>
		latDocumentAR = 3,
		
		/// <summary>
		/// Purchase document action: It generates a purchase request to be sent to the BP. This action is applied After the action is applied when creating an AP proposal to purchase document or when running the generation process option from the Electronic Tax wizard via the 'Accounting ---> Control of bookkeeping parameters ---> Periodical data for contingency' screen - here you should indicate the applicable period for which the purchase request/s should be sent'
		/// </summary>
		latDocumentAP = 4,
		
		/// <summary>
		/// Invoice draft action action: It generates an invoice document draft to be sent to the BP. This action is applied After the action is applied when creating an AR invoice draft document'
		/// </summary>
		latDraft = 5,
		
		/// <summary>
		/// Miscellaneous action: self defined via add-ons'
		/// </summary>
		latOther = 6,
		
		/// <summary>
		/// Skip action: Action for invoices to BP that should not be transferred since the invoices are for zero balance ---> Marketing Document Type Chnage Wizard / AR invoices created as send to BP'
		/// </summary>
		latSkip = 7,
		
		/// <summary>
		/// Contingency action. It submits an invoice report about the documents which were not sent to the Internal Revenues Service immediately while occuring a contingency condition.  The Contingency report should be submitted for each pack.'
		/// </summary>
		latContingency = 8,
		
		/// <summary>
		/// BP update action - when updating a BP card / when setting a BP card to approved Electronic Invoice user'
		/// </summary>
		latBpCheck = 9,
		
		/// <summary>
		/// Submitting incoming payments for download by customer'
		/// </summary>
		latPaymentIncoming = 10,
		
		/// <summary>
		/// Submitting outgoing payments for download by vendor'
		/// </summary>
		latPaymentOutgoing = 11,
		
		/// <summary>
		/// Import of BP potential reconciliation opened documents according to reference file and manual uploding of electronic opened documents and electronic opened document fixture'
		/// </summary>
		latReconciliation = 12,
	}
	
	/// <summary>
	/// Controls which price is picked for items whose pricing is defined with
	/// different price priorities.
	/// </summary>
	[global::System.Runtime.InteropServices.GuidAttribute("BCCD6C91-543C-4DC0-B129-DCDF9670CE46")]
	public enum EffectivePriceEnum
	{
		epDefaultPriority = 0,
		epLowestPrice = 1,
		epHighestPrice = 2,
	}
	
	/// <summary>
	/// Enumerates the Electronic Communication Statuses of Business Partners
	/// </summary>
	[global::System.Runtime.InteropServices.GuidAttribute("01190DB7-C361-42A1-A064-64A06F64A395")]
	public enum ElecCommStatusEnum
	{
		
		/// <summary>
		/// The Electronic Communication status of the Business Partner is Approved
		/// </summary>
		ecsApproved = 0,
		
		/// <summary>
		/// The Electronic Communication status of the Business Partner is Pending for Approval
		/// </summary>
		ecsPendingApproval = 1,
		
		/// <summary>
		/// The Electronic Communication status of the Business Partner is Rejected
		/// </summary>
		ecsRejected = 2,
	}
	
	/// <summary>
	/// Data Interface Type
	/// </summary>
	[global::System.Runtime.InteropServices.GuidAttribute("2B037487-8D88-4DF3-8117-F5CA84929685")]
	public enum ElectronicCommunicationActionServiceDataInterfaces
	{
		ecasECMCodeParamsCollection = 0,
		ecasECMCodeParams = 1,
		ecasECMActionStatusData = 2,
	}
	
	/// <summary>
	/// Data Interface Type
	/// </summary>
	[global::System.Runtime.InteropServices.GuidAttribute("68127E18-4ACC-48F3-A160-2E93C386BC72")]
	public enum ElectronicCommunicationActionsServiceDataInterfaces
	{
		ecasEcmAction = 0,
		ecasEcmActionParams = 1,
		ecasEcmActionDocParams = 2,
		ecasEcmActionLog = 3,
		ecasEcmActionLogCollection = 4,
		ecasEcmActionLogParams = 5,
	}
	
	[global::System.Runtime.InteropServices.GuidAttribute("3E763B0E-7322-4A03-BF54-D1621DEFD2AD")]
	public enum ElectronicDocGenTypeEnum
	{
		
		/// <summary>
		/// Action not relevant to a document
		/// </summary>
		edgt_NotRelevant = 0,
		
		/// <summary>
		/// Generate document
		/// </summary>
		edgt_Generate = 1,
		
		/// <summary>
		/// Document will be generated later
		/// </summary>
		edgt_GenerateLater = 2,
	}
	
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("4C78B3FE-8175-4218-924C-971F7A5E2F67")]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
	public class EcmActionLogClass : IEcmActionLog, EcmActionLog
	{
		
		/// <summary>
		/// Export data to XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(1)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Exporrt data to XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string ToXMLString();
		
		/// <summary>
		/// Retrieve schema for data XML document
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string GetXMLSchema();
		
		/// <summary>
		/// Import data from XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(4)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Import data from XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(5)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);
	}
	
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("E8BAA118-60E0-471A-917F-9DD1157DBC14")]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
	[global::System.Reflection.DefaultMemberAttribute("Item")]
	public class EWBTransporter_LinesClass : IEWBTransporter_Lines, EWBTransporter_Lines, System.Collections.IEnumerable
	{
		
		/// <summary>
		/// Enumerates the EwbTransporter_Line 
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(-4)]
		[global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1)))]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler" +
			", CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d5" +
			"0a3a")]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
		
		[global::System.Runtime.InteropServices.DispIdAttribute(0)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EWBTransporter_Line Item([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object vtIndex);
		
		/// <summary>
		/// Adds a transporter info  line
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EWBTransporter_Line Add();
		
		/// <summary>
		/// Exports XML document to a file.
		/// </summary>
		/// <param name="bstrFileName">The file name and path. </param>
		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Exports XML document to a string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(4)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string ToXMLString();
		
		/// <summary>
		/// Retrieves the schema for the XML document.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(5)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string GetXMLSchema();
		
		/// <summary>
		/// Removes a transporter info line.
		/// </summary>
		/// <param name="vtIndex">the index of the transporter line</param>
		[global::System.Runtime.InteropServices.DispIdAttribute(6)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void Remove([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object vtIndex);
	}
	
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("D60994BA-5E8C-43B5-968E-51FF350E7E28")]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
	public class ElectronicCommunicationActionServiceClass : IElectronicCommunicationActionService, ElectronicCommunicationActionService
	{
		
		/// <summary>
		/// Gets a data interface.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(1)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern object GetDataInterface([global::System.Runtime.InteropServices.InAttribute()] ElectronicCommunicationActionServiceDataInterfaces enumMSDI);
		
		/// <summary>
		/// Gets a data interface from XML file.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern object GetDataInterfaceFromXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Gets a data interface from XML string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern object GetDataInterfaceFromXMLString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXMLString);
		
		/// <summary>
		/// Confirms that the communication succeeded.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(10)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ConfirmSuccessOfCommunication([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ECMCodeParams pIECMCodeParams);
		
		/// <summary>
		/// Reports an error and continues.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(11)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ReportErrorAndContinue([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ECMCodeParams pIECMCodeParams);
		
		/// <summary>
		/// Reports an error and stops.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(12)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ReportErrorAndStop([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ECMCodeParams pIECMCodeParams);
		
		/// <summary>
		/// Get an action state for a given document code.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(13)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern ECMActionStatusData GetAction([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ECMCodeParams pIECMCodeParams);
		
		/// <summary>
		/// Update an action state.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(14)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void UpdateAction([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ECMActionStatusData pActionStatusData);
	}
	
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("668C77F2-2989-4BF2-8836-6AAECA78B949")]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
	public class ElectronicCommunicationActionsServiceClass : IElectronicCommunicationActionsService, ElectronicCommunicationActionsService
	{
		
		/// <summary>
		/// Gets a data interface.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(1)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern object GetDataInterface([global::System.Runtime.InteropServices.InAttribute()] ElectronicCommunicationActionsServiceDataInterfaces enumMSDI);
		
		/// <summary>
		/// Gets a data interface from XML string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern object GetDataInterfaceFromXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Gets a data interface from XML string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern object GetDataInterfaceFromXMLString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXMLString);
		
		/// <summary>
		/// Gets an electronic communication action.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(10)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EcmAction GetEcmAction([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EcmActionParams pIEcmActionParams);
		
		/// <summary>
		/// Adds an electronic communication action.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(11)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EcmAction AddEcmAction([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EcmAction pIEcmAction);
		
		/// <summary>
		/// Updates an electronic communication action.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(12)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void UpdateEcmAction([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EcmAction pIEcmAction);
		
		/// <summary>
		/// Deletes an electronic communication action.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(13)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void DeleteEcmAction([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EcmAction pIEcmAction);
		
		/// <summary>
		/// Gets an electronic communication action by document entry.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(14)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EcmAction GetEcmActionByDoc([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EcmActionDocParams pIEcmActionDocParams);
		
		/// <summary>
		/// Gets a list of electronic communication action logs.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(15)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EcmActionLogCollection GetEcmActionLogList([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EcmAction pIEcmAction);
		
		/// <summary>
		/// Gets an electronic communication action log.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(16)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EcmActionLog GetEcmActionLog([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EcmActionLogParams pIEcmActionLogParams);
		
		/// <summary>
		/// Adds an electronic communication action log.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(17)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EcmActionLog AddEcmActionLog([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] EcmActionLog pIEcmActionLog);
	}
	
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("DB39AAA2-9F5D-4DCE-B2AD-89E653E65733")]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
	public class EcmActionParamsClass : IEcmActionParams, EcmActionParams
	{
		
		/// <summary>
		/// Export data to XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(1)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Exporrt data to XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string ToXMLString();
		
		/// <summary>
		/// Retrieve schema for data XML document
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string GetXMLSchema();
		
		/// <summary>
		/// Import data from XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(4)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Import data from XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(5)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);
	}
	
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("DB39AAA2-9F5D-4DCE-B2AD-89E653E65734")]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
	public class EcmActionLogParamsClass : IEcmActionLogParams, EcmActionLogParams
	{
		
		/// <summary>
		/// Export data to XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(1)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Exporrt data to XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string ToXMLString();
		
		/// <summary>
		/// Retrieve schema for data XML document
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string GetXMLSchema();
		
		/// <summary>
		/// Import data from XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(4)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Import data from XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(5)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);
	}
	
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("C213146C-DD4C-4890-BB48-E478EE86D783")]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
	public class EcmActionDocParamsClass : IEcmActionDocParams, EcmActionDocParams
	{
		
		/// <summary>
		/// Export data to XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(1)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Exporrt data to XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string ToXMLString();
		
		/// <summary>
		/// Retrieve schema for data XML document
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string GetXMLSchema();
		
		/// <summary>
		/// Import data from XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(4)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Import data from XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(5)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);
	}
	
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("EA48C5F6-6EA3-4662-89A8-12046C05A1DA")]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
	[global::System.Reflection.DefaultMemberAttribute("Item")]
	public class EcmActionLogCollectionClass : IEcmActionLogCollection, EcmActionLogCollection, System.Collections.IEnumerable
	{
		
		/// <summary>
		/// Enumerates the EcmActionLog 
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(-4)]
		[global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1)))]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler" +
			", CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d5" +
			"0a3a")]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern System.Collections.IEnumerator GetEnumerator();
		
		[global::System.Runtime.InteropServices.DispIdAttribute(0)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EcmActionLog Item([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object vtIndex);
		
		/// <summary>
		/// Adds a action log line.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern EcmActionLog Add();
		
		/// <summary>
		/// Exports XML document to a file.
		/// </summary>
		/// <param name="bstrFileName">The file name and path. </param>
		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Exports XML document to a string.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(4)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string ToXMLString();
		
		/// <summary>
		/// Retrieves the schema for the XML document.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(5)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string GetXMLSchema();
	}
	
	[global::System.Runtime.InteropServices.ComImportAttribute()]
	[global::System.Runtime.InteropServices.GuidAttribute("DB968BD4-F736-4038-8311-875AD302BC42")]
	[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
	[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
	public class EcmActionClass : IEcmAction, EcmAction
	{
		
		/// <summary>
		/// Export data to XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(1)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Exporrt data to XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string ToXMLString();
		
		/// <summary>
		/// Retrieve schema for data XML document
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		[return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string GetXMLSchema();
		
		/// <summary>
		/// Import data from XML file
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(4)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrFileName);
		
		/// <summary>
		/// Import data from XML string
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(5)]
		[global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string bstrXML);
	}
}
