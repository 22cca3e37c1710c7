/*
 * Root of the notary complement: a version string, the list of DescInmueble records, and one
 * object each for operation, notary, Enajenante and acquirer data. All of these are null until
 * assigned.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities.NotariosPublicosEntity
{
	public class NotariosPublicosEntity
	{
		private string m_Version;
		private List<DescInmueble> m_DescInmuebles;
		private DatosOperacion m_DatosOperacion;
		private DatosNotario m_DatosNotario;
		private DatosEnajenante m_DatosEnajenante;
		private DatosAdquirientee m_DatosAdquiriente;


		public string Version { get => m_Version; set => m_Version = value; }
		public List<DescInmueble> DescInmuebles { get => m_DescInmuebles; set => m_DescInmuebles = value; }
		/// <summary>
		/// The property name is spelled DatosOeracion, and code must use that name to reach
		/// m_DatosOperacion.
		/// </summary>
		public DatosOperacion DatosOeracion { get => m_DatosOperacion; set => m_DatosOperacion = value; }
		public DatosNotario DatosNotario { get => m_DatosNotario; set => m_DatosNotario = value; }
		public DatosEnajenante DatosEnajenante { get => m_DatosEnajenante; set => m_DatosEnajenante = value; }
		public DatosAdquirientee DatosAdquiriente { get => m_DatosAdquiriente; set => m_DatosAdquiriente = value; }
	}
}
