/*
 * One property address record for the notary complement: a TipoInmueble string followed by ten
 * address parts, each a separate string behind a pass-through property. There is no constructor or
 * validation, so unset parts stay null rather than empty.
 */
namespace CFDLib.Entities.NotariosPublicosEntity
{
	public class DescInmueble
	{
		private string m_TipoInmueble;
		private string m_Calle;
		private string m_NoExterior;
		private string m_NoInterior;
		private string m_Colonia;
		private string m_Localidad;
		private string m_Referencia;
		private string m_Municipio;
		private string m_Estado;
		private string m_Pais;
		/// <summary>
		/// Kept as a string, so leading zeros in a postal code are preserved exactly as assigned.
		/// </summary>
		private string m_CodigoPostal;

		public string TipoInmueble { get => m_TipoInmueble; set => m_TipoInmueble = value; }
		public string Calle { get => m_Calle; set => m_Calle = value; }
		public string NoExterior { get => m_NoExterior; set => m_NoExterior = value; }
		public string NoInterior { get => m_NoInterior; set => m_NoInterior = value; }
		public string Colonia { get => m_Colonia; set => m_Colonia = value; }
		public string Localidad { get => m_Localidad; set => m_Localidad = value; }
		public string Referencia { get => m_Referencia; set => m_Referencia = value; }
		public string Municipio { get => m_Municipio; set => m_Municipio = value; }
		public string Estado { get => m_Estado; set => m_Estado = value; }
		public string Pais { get => m_Pais; set => m_Pais = value; }
		public string CodigoPostal { get => m_CodigoPostal; set => m_CodigoPostal = value; }
	}
}
