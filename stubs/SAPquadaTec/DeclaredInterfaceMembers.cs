// Stand-in for the SAP Business One DI API: the members the callers use on three interfaces SAPquadaTec/src declares (the COM classes
// implementing them declare the same members; FormattedSearchesRow and BPBankAccountsRows are the managed classes).
using System.Runtime.InteropServices;
namespace SAPquadaTec
{
	public partial interface IFormattedSearches
	{
		BoFormattedSearchActionEnum Action { get; set; }
		string FormID { get; set; }
		string ItemID { get; set; }
		string ColumnID { get; set; }
		int QueryID { get; set; }
		BoYesNoEnum ByField { get; set; }
		BoYesNoEnum Refresh { get; set; }
		string FieldID { get; set; }
		bool GetByKey(int Index);
		int Add();
		int Update();
	}
	public partial interface IBPBankAccounts
	{
		int Count { get; }
		void SetCurrentLine(int LineNum);
		void Add();
		void Delete();
		string BankCode { get; set; }
		string BPCode { get; set; }
		string Branch { get; set; }
		string Country { get; set; }
		string AccountNo { get; set; }
	}
	public partial interface IBatchNumbers
	{
		string BatchNumber { get; set; }
		double Quantity { get; set; }
		int BaseLineNumber { get; set; }
	}
}
