/*
 * Declares the COM service class for solution statuses. The members at IDs 1 to 3 return a data
 * object typed as IDispatch, chosen by enum value or built from an XML file or string, and the
 * caller must cast it. The members at IDs 10 to 14 link the types together: Add takes a status and
 * returns a params object, and that same params type is what Get and Delete accept. Update takes
 * the status object itself, and the list call returns a params collection.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("BCCBA528-E381-4559-90D2-A242DE43AD60")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType((short)2)]
	[ComImport]
	public class ServiceCallSolutionStatusServiceClass : IServiceCallSolutionStatusService, ServiceCallSolutionStatusService
	{
		/// <summary>
		/// The enum travels as its integer value. For example, scsssServiceCallSolutionStatusParams
		/// is 2 and asks for an object the caller casts to ServiceCallSolutionStatusParams.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterface([In] ServiceCallSolutionStatusServiceDataInterfaces enumMSDI);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLFile([In][MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLString([In][MarshalAs(UnmanagedType.BStr)] string bstrXMLString);

		/// <summary>
		/// The params object returned here has the type that Get and Delete require, so a caller
		/// that wants to address the same entry later needs to keep it.
		/// </summary>
		[DispId(10)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ServiceCallSolutionStatusParams AddServiceCallSolutionStatus([In][MarshalAs(UnmanagedType.Interface)] ServiceCallSolutionStatus pIServiceCallSolutionStatus);

		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void UpdateServiceCallSolutionStatus([In][MarshalAs(UnmanagedType.Interface)] ServiceCallSolutionStatus pIServiceCallSolutionStatus);

		[DispId(12)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void DeleteServiceCallSolutionStatus([In][MarshalAs(UnmanagedType.Interface)] ServiceCallSolutionStatusParams pIServiceCallSolutionStatusParams);

		[DispId(13)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ServiceCallSolutionStatus GetServiceCallSolutionStatus([In][MarshalAs(UnmanagedType.Interface)] ServiceCallSolutionStatusParams pIServiceCallSolutionStatusParams);

		[DispId(14)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ServiceCallSolutionStatusParamsCollection GetServiceCallSolutionStatusList();
	}
}
