/*
 * Action codes: sucaWarning is 0 and so the default, and sucaBlock is 1.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[Guid("31065419-20A9-40C5-A095-6973B8F8DDB5")]
	public enum SingleUserConnectionActionEnum
	{
		sucaBlock = 1,
		sucaWarning = 0
	}
}
