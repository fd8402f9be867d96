/*
 * Declares the COM params class, which can be created by GUID. Every member is an extern stub that
 * the runtime routes to the COM object, turning .NET strings into BSTRs on the way in and BSTR
 * results back into strings.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	/// <summary>
	/// TypeLibType value 2 is the FCanCreate flag, so the class can be instantiated directly;
	/// ClassInterfaceType.None exposes no class interface of its own.
	/// </summary>
	[Guid("08186613-A26E-4BC9-9832-3422FC4621D5")]
	[TypeLibType((short)2)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class ServiceCallSolutionStatusParamsClass : IServiceCallSolutionStatusParams, ServiceCallSolutionStatusParams
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([In][MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLFile([In][MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FromXMLString([In][MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}
}
