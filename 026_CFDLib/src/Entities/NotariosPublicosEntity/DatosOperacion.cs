/*
 * Operation data for the notary complement, exposed through pass-through properties. Without a
 * constructor, FechaInstNotarial starts at DateTime.MinValue and the int and three decimals start
 * at 0. MontoOperacion, Subtotal and IVA are stored independently, and none is derived from
 * another.
 */
using System;

namespace CFDLib.Entities.NotariosPublicosEntity
{
	public class DatosOperacion
	{
		private int m_NumInstrumentoNotarial;
		private DateTime m_FechaInstNotarial;
		private decimal m_MontoOperacion;
		private decimal m_Subtotal;
		private decimal m_IVA;

		public int NumInstrumentoNotarial { get => m_NumInstrumentoNotarial; set => m_NumInstrumentoNotarial = value; }
		public DateTime FechaInstNotarial { get => m_FechaInstNotarial; set => m_FechaInstNotarial = value; }
		public decimal MontoOperacion { get => m_MontoOperacion; set => m_MontoOperacion = value; }
		public decimal Subtotal { get => m_Subtotal; set => m_Subtotal = value; }
		public decimal IVA { get => m_IVA; set => m_IVA = value; }
	}
}
