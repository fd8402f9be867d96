/*
 * Selects which data object the status service's GetDataInterface returns. The members are 0, 1
 * and 2 in declaration order, so reordering them changes the value sent.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("9FA265F9-9D34-4CC7-B985-E123BD53F9BC")]
	public enum ServiceCallStatusServiceDataInterfaces
	{
		scssServiceCallStatus,
		scssServiceCallStatusParamsCollection,
		scssServiceCallStatusParams
	}
}
