/*
 * Declares a COM-imported class whose extern Add, SetCurrentLine and Delete run in the COM object;
 * the dispatch IDs 1, 2 and 4 follow the type library, not the source order.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[TypeLibType((System.Int16)2)]
	[Guid("FC23201F-196D-40E5-A3CA-C8DA72FC63B2")]
	[ClassInterface((System.Int16)0)]
	[ComImport]
    public class BPBranchAssignmentClass : IBPBranchAssignment, BPBranchAssignment
	{
        [DispId(1)]
        public virtual extern void Add();

        [DispId(2)]
        public virtual extern void SetCurrentLine(int LineNum);

        [DispId(4)]
        public virtual extern void Delete();
    }
}
