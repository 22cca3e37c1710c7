/*
 * Holds a customs document number as a string, null by default.
 */
namespace CFDLib.Entities.Cfd40
{
    public class InformacionAduanera
    {
        public string NumeroPedimento { get; set; }
    }
}
