/*
 * Selects which data object GetDataInterface creates, using values 0 to 2 whose names mirror the
 * setup, params-collection and params types.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [Guid("19CD9C63-B193-49EE-8734-5D5BDEEC740F")]
  public enum SalesOpportunityCompetitorsSetupServiceDataInterfaces
  {
    socssSalesOpportunityCompetitorSetup = 0,
    socssSalesOpportunityCompetitorSetupParamsCollection = 1,
    socssSalesOpportunityCompetitorSetupParams = 2,
  }
}
