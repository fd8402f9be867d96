/*
 * Lists the kinds of data object that the solution-status service's GetDataInterface can return.
 * The members take the values 0, 1 and 2 in declaration order, so reordering them changes the
 * value sent to COM.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("FF9D1F51-B7E0-412B-B8E5-C337C3391B02")]
	public enum ServiceCallSolutionStatusServiceDataInterfaces
	{
		scsssServiceCallSolutionStatus,
		scsssServiceCallSolutionStatusParamsCollection,
		scsssServiceCallSolutionStatusParams
	}
}
