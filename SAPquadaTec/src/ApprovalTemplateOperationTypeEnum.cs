/*
 * Declares a COM enum, tied to its Guid, whose members take the values 0 (opcodeUndefined) through
 * 8 (opcodeNotInRange) in declaration order.
 */
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("2C939B98-0E20-4085-8162-5F53FA2D359D")]
	public enum ApprovalTemplateOperationTypeEnum
	{
		opcodeUndefined,
		opcodeGreaterThan,
		opcodeGreaterOrEqual,
		opcodeLessThan,
		opcodeLessOrEqual,
		opcodeEqual,
		opcodeDoesNotEqual,
		opcodeInRange,
		opcodeNotInRange
	}
}
