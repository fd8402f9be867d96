/*
 * Selects what GetDataInterface builds. Value 0, which is the enum default, gives the collection,
 * not the single params object.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[Guid("6FE68342-B192-40BE-BBF9-C384CDEC46DB")]
	public enum ServiceTaxPostingServiceDataInterfaces
	{
		stpsServiceTaxPostingParams = 1,
		stpsServiceTaxPostingParamsCollection = 0
	}
}
