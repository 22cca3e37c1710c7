/*
 * Stores the ValorMercado and PrecioAlOtorgarse amounts; both are decimals that start at zero.
 */
namespace CFDLib.Entities.Complementos.Nomina12 {
	public class AccionesOTitulosEntity {
		public decimal ValorMercado { get; set; }
		public decimal PrecioAlOtorgarse { get; set; }
	}
}
