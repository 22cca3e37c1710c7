/*
 * Holds the trust's withholding for the non-business trust complement: an amount and its
 * description. The amount is a double, while the other complement amounts are decimals.
 */
namespace CFDLib.Entities.Retenciones.Complemento
{
    public class RetEfectFideicomisoEntity
    {
        public class FieldNames
        {
            public const string MontRetRelPagFideic = "MontRetRelPagFi";
            public const string DescRetRelPagFideic = "DescRetRelPagFi";

            public FieldNames() { }
        }

        public double MontRetRelPagFideic { get; set; }

        public string DescRetRelPagFideic { get; set; }

        public RetEfectFideicomisoEntity() { }
    }
}
