/*
 * Wraps a single list of DescInmueble records, which stays null until a caller assigns one.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.NotariosPublicosEntity
{
	public class DescInmuebles
	{
		// Miembros privados.
		private List<DescInmueble> m_DescInmueble;

		public List<DescInmueble> DescInmueble { get => m_DescInmueble; set => m_DescInmueble = value; }
	}
}
