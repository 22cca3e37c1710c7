/*
 * Carries the header data of one withholding document: version, folio, serie, certificate and
 * seals, issue and stamping dates, withholding key and description, UUID, the XML text, status
 * flags for generation and cancellation, and the total withheld. FieldNames pairs many of these
 * properties with string keys that do not always match the property names, for example Id with
 * num_doc and Descripcion with Descr. The only logic is FechaFormatted; every other property is an
 * auto-property with no validation.
 */
using System;

namespace CFDLib.Entities.Retenciones
{
    public class BaseRetencionEntity
    {
        /// <summary>
        /// String keys for the properties above; not every property has one, for example
        /// IsCancelledSAT and BookId have none.
        /// </summary>
        public class FieldNames
        {
            public const string Version = "Version";
            public const string FolioInt = "Folio";
            public const string Sello = "Sello";
            public const string NumCert = "NumCert";
            public const string Cert = "Cert";
            public const string FechaExp = "FechaExp";
            public const string CveRet = "CveRet";
            public const string Descripcion = "Descr";
            public const string UUID = "uuid";
            public const string xml = "xml";
            public const string IsGenerated = "isGenerated";
            public const string IsCancelled = "isCancelled";
            public const string CancelledOn = "cancelledOn";
            public const string Serie = "serie";
            public const string FechaTimb = "FechaTimb";
            public const string Id = "num_doc";
            public const string SelloSAT = "SelloSAT";
            public const string CertificadoSAT = "CertSAT";
            public const string CveDescript = "CveDescript";
            public const string ImpRetenidos = "ImpRetenidos";
            public const string Periodo = "Periodo";

            public FieldNames() { }
        }

        public string Version { get; set; }

        public string FolioInt { get; set; }

        public string Sello { get; set; }

        public string NumCert { get; set; }

        public string Cert { get; set; }

        public DateTime FechaExp { get; set; }

        /// <summary>
        /// Renders FechaExp with the sortable "s" pattern yyyy-MM-ddTHH:mm:ss, then turns any space
        /// into T and any slash into a hyphen.
        /// </summary>
        public string FechaFormatted { get { return FechaExp.ToString("s").Replace(' ', 'T').Replace('/', '-'); } }

        public string CveRetenc { get; set; }

        public string DescRetenc { get; set; }

        public string UUID { get; set; }

        public string XML { get; set; }

        public bool IsGenerated { get; set; }

        public bool IsCancelled { get; set; }

        public bool IsCancelledSAT { get; set; }

        public DateTime CancelledOn { get; set; }

        public string Serie { get; set; }

        public DateTime FechaTimbrado { get; set; }

        public int Id { get; set; }

        public int BookId { get; set; }

        public string SelloSAT { get; set; }

        public string CertificadoSAT { get; set; }

        public string CveDescripción { get; set; }

        public decimal ImpRetenidos { get; set; }

        public string Periodo { get; set; }

        public BaseRetencionEntity() { }
    }
}
