/*
 * Declares the COM service class for service-call statuses. GetDataInterface and its two XML
 * variants return a data object as IDispatch, which the caller casts to the status, params or
 * params-collection type. The calls at IDs 10 to 14 link those types: AddServiceCallStatus takes a
 * status and returns a params object, and that params type is what Get and Delete take. Update
 * takes the status itself, and the list call returns a params collection.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("7F9581D3-34A6-4B9A-88E3-E518307C6FF6")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType((short)2)]
	[ComImport]
	public class ServiceCallStatusServiceClass : IServiceCallStatusService, ServiceCallStatusService
	{
		/// <summary>
		/// The enum argument is passed as its integer value; for example,
		/// scssServiceCallStatusParamsCollection sends 1.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterface([In] ServiceCallStatusServiceDataInterfaces enumMSDI);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLFile([In][MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLString([In][MarshalAs(UnmanagedType.BStr)] string bstrXMLString);

		[DispId(10)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ServiceCallStatusParams AddServiceCallStatus([In][MarshalAs(UnmanagedType.Interface)] ServiceCallStatus pIServiceCallStatus);

		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void UpdateServiceCallStatus([In][MarshalAs(UnmanagedType.Interface)] ServiceCallStatus pIServiceCallStatus);

		[DispId(12)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void DeleteServiceCallStatus([In][MarshalAs(UnmanagedType.Interface)] ServiceCallStatusParams pIServiceCallStatusParams);

		[DispId(13)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ServiceCallStatus GetServiceCallStatus([In][MarshalAs(UnmanagedType.Interface)] ServiceCallStatusParams pIServiceCallStatusParams);

		/// <summary>
		/// The returned collection can be enumerated with foreach or indexed through its default
		/// Item member.
		/// </summary>
		[DispId(14)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ServiceCallStatusParamsCollection GetServiceCallStatusList();
	}
}
