/*
 * Pairs an OrigenRecurso string with a MontoRecursoPropio decimal that defaults to zero.
 */
namespace CFDLib.Entities.Complementos.Nomina12 {
	public class EntidadSNCFEntity {
		public string OrigenRecurso { get; set; }
		public decimal MontoRecursoPropio { get; set; }
	}
}
