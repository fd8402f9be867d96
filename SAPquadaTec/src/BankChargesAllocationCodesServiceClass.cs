/*
 * Declares the COM-imported service for bank charges allocation codes, whose methods all run in
 * the COM object. A caller gets data objects from GetDataInterface or from XML. Add and Update
 * take a BankChargesAllocationCode, and Add returns a BankChargesAllocationCodeParams. That params
 * type is the input to Delete, Get and SetDefault, and the list call returns a collection of the
 * same type, so its items can be passed to those calls.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("1CBABC7A-347F-48EA-A6F6-FCA17C04A159")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BankChargesAllocationCodesServiceClass : IBankChargesAllocationCodesService, BankChargesAllocationCodesService
	{
        /// <summary>
        /// Returns an IDispatch object for the chosen enum member, typed as object, so the caller
        /// must cast it to the interface it needs.
        /// </summary>
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterface([In]BankChargesAllocationCodesServiceDataInterfaces enumMSDI);

        [DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLFile([In][MarshalAs(UnmanagedType.BStr)]string bstrFileName);

        [DispId(3)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetDataInterfaceFromXMLString([In][MarshalAs(UnmanagedType.BStr)]string bstrXMLString);

        [DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BankChargesAllocationCodeParams AddBankChargesAllocationCode([In][MarshalAs(UnmanagedType.Interface)]BankChargesAllocationCode pIBankChargesAllocationCode);

        [DispId(11)]
        public virtual extern void UpdateBankChargesAllocationCode([In][MarshalAs(UnmanagedType.Interface)]BankChargesAllocationCode pIBankChargesAllocationCode);

        [DispId(12)]
        public virtual extern void DeleteBankChargesAllocationCode([In][MarshalAs(UnmanagedType.Interface)]BankChargesAllocationCodeParams pIBankChargesAllocationCodeParams);

        /// <summary>
        /// Turns a params object, such as one taken from the list, back into a full
        /// BankChargesAllocationCode, which has the type that Update takes.
        /// </summary>
        [DispId(13)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BankChargesAllocationCode GetBankChargesAllocationCode([In][MarshalAs(UnmanagedType.Interface)]BankChargesAllocationCodeParams pIBankChargesAllocationCodeParams);
        
        [DispId(14)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern BankChargesAllocationCodesParams GetBankChargesAllocationCodeList();

        [DispId(15)]
        public virtual extern void SetDefaultBankChargesAllocationCode([In][MarshalAs(UnmanagedType.Interface)]BankChargesAllocationCodeParams pIBankChargesAllocationCodeParams);
    }
}
