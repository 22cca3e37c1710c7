/*
 * Mirrors DatosAdquirientee for the Enajenante side: a CoproSocConyugalE string, one
 * DatosUnEnajenante object and a DatosEnajenanteCopSC list. All are null until set, and none is
 * checked against the others.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.NotariosPublicosEntity
{
	public class DatosEnajenante
	{
		private string m_CoproSocConyugalE;
		private DatosUnEnajenante m_DatosUnEnajenante;
		private List<DatosEnajenanteCopSC> m_DatosEnajenanteCopSC;

		public string CoproSocConyugalE { get => m_CoproSocConyugalE; set => m_CoproSocConyugalE = value; }
		public DatosUnEnajenante DatosUnEnajenante { get => m_DatosUnEnajenante; set => m_DatosUnEnajenante = value; }
		public List<DatosEnajenanteCopSC> DatosEnajenanteCopSC { get => m_DatosEnajenanteCopSC; set => m_DatosEnajenanteCopSC = value; }
	}
}
