/*
 * Five decimal amounts that start at zero; none is derived from another, so each must be set
 * explicitly.
 */
namespace CFDLib.Entities.Complementos.Nomina12 {
	public class JubilacionPensionRetiroEntity {
		public decimal TotalUnaExhibicion { get; set; }
		public decimal TotalParcialidad { get; set; }
		public decimal MontoDiario { get; set; }
		public decimal IngresoAcumulable { get; set; }
		public decimal IngresoNoAcumulable { get; set; }
	}
}
