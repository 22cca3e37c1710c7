/*
 * Notary data with string CURP, EntidadFederativa and Adscripcion plus an int NumNotaria. Without
 * a constructor, the strings start null and NumNotaria starts at 0.
 */
namespace CFDLib.Entities.NotariosPublicosEntity
{
	public class DatosNotario
	{
		private string m_CURP;
		private int m_NumNotaria;
		private string m_EntidadFederativa;
		private string m_Adscripcion;

		public string CURP { get => m_CURP; set => m_CURP = value; }
		public int NumNotaria { get => m_NumNotaria; set => m_NumNotaria = value; }
		public string EntidadFederativa { get => m_EntidadFederativa; set => m_EntidadFederativa = value; }
		public string Adscripcion { get => m_Adscripcion; set => m_Adscripcion = value; }
	}
}
