/*
 * Acquirer data for the notary complement: a CoproSocConyugalE string, one DatosUnAdquiriente
 * object and a list of DatosAdquirientesCopSC entries. Nothing here enforces which of these is
 * filled, and all start null.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.NotariosPublicosEntity
{
	public class DatosAdquirientee
	{
		private string m_CoproSocConyugalE;
		private DatosUnAdquiriente m_DatosUnAdquiriente;
		private List<DatosAdquirientesCopSC> m_DatosAdquirientesCopSC;

		public string CoproSocConyugalE { get => m_CoproSocConyugalE; set => m_CoproSocConyugalE = value; }
		public DatosUnAdquiriente DatosUnAdquiriente { get => m_DatosUnAdquiriente; set => m_DatosUnAdquiriente = value; }
		public List<DatosAdquirientesCopSC> DatosAdquirientesCopSC { get => m_DatosAdquirientesCopSC; set => m_DatosAdquirientesCopSC = value; }
	}
}
