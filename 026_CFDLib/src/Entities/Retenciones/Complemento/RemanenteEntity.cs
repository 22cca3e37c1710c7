/*
 * Holds one decimal, ProporcionRem, used through DividendosEntity.Remanente; it starts at zero and
 * pairs with the key ProporcionRem.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class RemanenteEntity
    {
        public class FieldNames
        {
            public const string ProporcionRemanente = "ProporcionRem";

            public FieldNames() { }
        }

        public decimal ProporcionRem { get; set; }

        public RemanenteEntity() { }

    }
}
