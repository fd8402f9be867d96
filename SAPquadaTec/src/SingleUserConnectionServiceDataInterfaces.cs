/*
 * Selects what SingleUserConnectionServiceClass.GetDataInterface builds: 0, the default, is the
 * params object and 1 is the connection object.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[Guid("2A7F5D8F-CDBB-4940-B619-A4579D8670AB")]
	public enum SingleUserConnectionServiceDataInterfaces
	{
		sucsSingleUserConnection = 1,
		sucsSingleUserConnectionParams = 0
	}
}
