/*
 * Two deduction totals plus a DeduccionEntity list that stays null until assigned.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.Complementos.Nomina12 {
	public class DeduccionesEntity {
		public decimal TotalOtrasDeducciones { get; set; }
		public decimal TotalImpuestosRetenidos { get; set; }
		public List<DeduccionEntity> Deducciones { get; set; }
	}
}
