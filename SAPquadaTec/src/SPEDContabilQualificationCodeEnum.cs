/*
 * Enumerates seventeen qualification codes, numbered 0 to 16 without gaps, under a fixed GUID so
 * COM clients see one stable type.
 */
namespace SAPquadaTec
{
  using System;
  using System.Runtime.InteropServices;
  
  [Guid("9B27249E-6AAD-4F21-A9D1-B81BBB04CD43")]
  public enum SPEDContabilQualificationCodeEnum
  {
    /// <summary>
    /// spedNA is 0, so an uninitialized field of this type reads as spedNA rather than as an
    /// unnamed value.
    /// </summary>
    spedNA = 0,
    spedDiretor = 1,
    spedConselheiroDeAdministracao = 2,
    spedAdministrador = 3,
    spedAdministradorDoGrupo = 4,
    spedAdministradorDeSociedadeFiliada = 5,
    spedAdministradorJudicialPessoaFisica = 6,
    spedAdministradorJudicialPessoaJuridicaProfissionalResponsavel = 7,
    spedAdministradorJudicialGestor = 8,
    spedGestorJudicial = 9,
    spedProcurador = 10,
    spedInventariante = 11,
    spedLiquidante = 12,
    spedInterventor = 13,
    spedEmpresario = 14,
    spedContador = 15,
    spedOutros = 16,
  }
}
