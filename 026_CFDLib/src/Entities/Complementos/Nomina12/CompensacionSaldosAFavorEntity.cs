/*
 * Holds SaldoAFavor, RemanenteSalFav and an int Año; every member starts at zero until set.
 */
namespace CFDLib.Entities.Complementos.Nomina12 {
	public class CompensacionSaldosAFavorEntity {
		public decimal SaldoAFavor { get; set; }
		public int Año { get; set; }
		public decimal RemanenteSalFav { get; set; }
	}
}
