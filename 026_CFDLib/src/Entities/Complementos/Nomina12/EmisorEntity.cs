/*
 * Issuer data for the payroll complement; EntidadSNCF stays null unless a caller sets it.
 */
namespace CFDLib.Entities.Complementos.Nomina12 {
	public class EmisorEntity {
		public string Curp { get; set; }
		public string RegistroPatronal { get; set; }
		public string RfcPatronOrigen { get; set; }
		public EntidadSNCFEntity EntidadSNCF { get; set; }
	}
}
