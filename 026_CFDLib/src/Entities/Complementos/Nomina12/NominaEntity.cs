/*
 * Root payroll entity linking Emisor, Receptor, Percepciones, Deducciones, Incapacidades and
 * OtrosPagos. Its totals are plain stored values that nothing here recomputes. The constructor
 * sets only Version, which leaves the DateTime fields at DateTime.MinValue and the object and list
 * members null.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities.Complementos.Nomina12 {
	public class NominaEntity {
		public string Version { get; set; }
		public string TipoNomina { get; set; }
		public DateTime FechaPago { get; set; }
		public DateTime FechaInicialPago { get; set; }
		public DateTime FechaFinalPago { get; set; }
		public decimal NumDiasPagados { get; set; }
		public decimal TotalPercepciones { get; set; }
		public decimal TotalDeducciones { get; set; }
		public decimal TotalOtrosPagos { get; set; }
		public EmisorEntity Emisor { get; set; }
		public ReceptorEntity Receptor { get; set; }
		public PercepcionesEntity Percepciones { get; set; }
		public DeduccionesEntity Deducciones { get; set; }
		public List<IncapacidadEntity> Incapacidades { get; set; }
		public List<OtroPagoEntity> OtrosPagos { get; set; }
		public decimal Total { get; set; }

		/// <summary>
		/// Constructor
		/// </summary>
		public NominaEntity() {
			Version = "1.2";
		}

		/// <summary>
		/// Copia superficial de Propiedades, sin clonar los objetos.
		/// </summary>
		/// <returns>new NominaEntity</returns>
		public NominaEntity ShallowCopy() {
			// MemberwiseClone copies each field, so the copy shares the same Emisor, Receptor and
			// list instances with the original. Adding an item to one object's Incapacidades also
			// changes the other's.
			return (NominaEntity)MemberwiseClone();
		}
	}
}
