/*
 * Holds a property tax account number as text, null until set.
 */
namespace CFDLib.Entities.Cfd40
{
    public class CuentaPredial
    {
        public string Numero { get; set; }


    }
}
