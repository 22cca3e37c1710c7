/*
 * One record of int DiasIncapacidad, string TipoIncapacidad and decimal ImporteMonetario.
 */
namespace CFDLib.Entities.Complementos.Nomina12 {
	public class IncapacidadEntity {
		public int DiasIncapacidad { get; set; }
		public string TipoIncapacidad { get; set; }
		public decimal ImporteMonetario { get; set; }
	}
}
