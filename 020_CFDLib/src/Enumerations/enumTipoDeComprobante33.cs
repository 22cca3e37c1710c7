/*
 * Holds one-letter string codes, one per comprobante type, as constants rather than as an enum.
 */
namespace CFDLib.Enumerations
{
    public class enumTipoDeComprobante33
    {
        public const string Ingreso = "I";
        public const string Egreso = "E";
        public const string Traslado = "T";
        public const string Nomina = "N";
        public const string Pago = "P";
    }
}
