/*
 * Declares a COM class with three extern methods forwarded by dispatch ID. SetCurrentLine takes an
 * int line number, while Add and Delete take no arguments, so whatever they act on is selected
 * inside the COM object rather than passed in.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("71ECA915-CB27-41B1-9E9F-DF819F1C52D6")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType((short)2)]
	[ComImport]
	public class ServiceCallSolutionsClass : IServiceCallSolutions, ServiceCallSolutions
	{
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetCurrentLine(int LineNum);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Add();

		[DispId(7)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Delete();
	}
}
