/*
 * Three-level data tree for the INE complement. CLS_INEEntity holds process and committee strings
 * and a list of CLS_Entidad, and each of those holds a list of CLS_Contabilidad carrying an int
 * IdContabilidad. Lists are null until assigned, ints start at 0, and nothing is checked.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities.INEConstruccion
{
	/// <summary>
	/// http://www.inea.gob.mx/transparencia/pdf/otros_temas_interes/Anexo_24_Guia_de_llenado_de__Complemento_INEv1.0a.pdf
	/// Estructura del Entity para Complemento INE
	/// </summary>
	public class CLS_INEEntity
	{
		private string m_Version;
		private string _TipoProceso;
		private string _TipoComite;
		/// <summary>
		/// Declared as Int32 but exposed as int, which is the same type. This top-level
		/// IdContabilidad is separate from the values in the CLS_Contabilidad entries.
		/// </summary>
		private Int32 _IdContabilidad;
		private List<CLS_Entidad> _Entidad;

		public string Version { get => m_Version; set => m_Version = value; }
		public string TipoProceso { get => _TipoProceso; set => _TipoProceso = value; }
		public string TipoComite { get => _TipoComite; set => _TipoComite = value; }
		public int IdContabilidad { get => _IdContabilidad; set => _IdContabilidad = value; }
		public List<CLS_Entidad> Entidad { get => _Entidad; set => _Entidad = value; }
	}

	public class CLS_Entidad
	{
		private string _ClaveEntidad;
		private string _Ambito;
		private List<CLS_Contabilidad> _Contabilidad;

		public string ClaveEntidad { get => _ClaveEntidad; set => _ClaveEntidad = value; }
		public string Ambito { get => _Ambito; set => _Ambito = value; }
		public List<CLS_Contabilidad> Contabilidad { get => _Contabilidad; set => _Contabilidad = value; }
	}

	public class CLS_Contabilidad
	{
		private int _IdContabilidad;
		public int IdContabilidad { get => _IdContabilidad; set => _IdContabilidad = value; }
	}
}
