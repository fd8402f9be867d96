/*
 * Declares a COM collection of solution-status params objects. Item sits at dispatch ID 0 as the
 * default member, so indexed access resolves to it. GetEnumerator at ID -4 is marshalled into a
 * .NET IEnumerator, which lets foreach walk the items. Add takes no arguments and returns a params
 * object.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Reflection;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("4E0DC009-5AF1-4931-92D5-B5C051C11800")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType((short)2)]
	[DefaultMember("Item")]
	[ComImport]
	public class ServiceCallSolutionStatusParamsCollectionClass : IServiceCallSolutionStatusParamsCollection, ServiceCallSolutionStatusParamsCollection, IEnumerable
	{
		/// <summary>
		/// The custom marshaler wraps the IEnumVARIANT returned by the COM object as an
		/// IEnumerator, and TypeLibFunc flag 1 marks the member restricted in the type library.
		/// </summary>
		[TypeLibFunc((short)1)]
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();

		/// <summary>
		/// vtIndex is passed as a VARIANT, so at this layer the index is not limited to an int; the
		/// .NET type of the argument decides the variant type that is sent.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ServiceCallSolutionStatusParams Item([In][MarshalAs(UnmanagedType.Struct)] object vtIndex);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ServiceCallSolutionStatusParams Add();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ToXMLFile([In][MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
	}
}
