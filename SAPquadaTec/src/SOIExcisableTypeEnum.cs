/*
 * Names four integer codes, 1 to 4, under a fixed GUID; zero, the enum's default value, matches
 * none of them.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [Guid("364A223B-81BC-4C56-A850-40B122C18521")]
  public enum SOIExcisableTypeEnum
  {
    se_Excisable = 1,
    se_Exemption = 2,
    se_PaidToOther = 3,
    se_NotExcisable = 4,
  }
}
