/*
 * Lists six account codes numbered 0 to 5 without gaps; 0, spedContasDeAtivo, is also what an
 * unset field of this type holds.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [Guid("5D355645-C0C4-4D42-BE39-7908FDA4D3FE")]
  public enum SPEDContabilAccountPurposeCode
  {
    spedContasDeAtivo = 0,
    spedContasDePassivo = 1,
    spedPatrimonioLiquido = 2,
    spedContasDeResultado = 3,
    spedContasDeCompensacao = 4,
    spedOutras = 5,
  }
}
