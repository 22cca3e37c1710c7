/*
 * Holds the header values of one retention document, its stamping and cancellation state, and a
 * FieldNames table of string constants that goes with most properties. Every member except
 * FechaFormatted is an auto-property with no checks. There is no constructor, so strings start
 * null, flags start false and dates start at DateTime.MinValue.
 */
using System;

namespace CFDLib.Entities.Retenciones
{
    public class BaseRetencionEntity
    {
        public string Version { get; set; }

        public string FolioInt { get; set; }

        public string Sello { get; set; }

        public string NumCert { get; set; }

        public string Cert { get; set; }

        public DateTime FechaExp { get; set; }

        /// <summary>
        /// The standard "s" format writes yyyy-MM-ddTHH:mm:ss the same way in any culture, with no
        /// time zone and no fractional seconds, and an unset FechaExp comes out as
        /// DateTime.MinValue in that pattern.
        /// </summary>
        public string FechaFormatted { get { return FechaExp.ToString("s").Replace(' ', 'T').Replace('/', '-'); } }

        public string LugarExpRetenc { get; set; }

        public string CveRetenc { get; set; }

        public string DescRetenc { get; set; }

        public string UUID { get; set; }

        public string XML { get; set; }

        public bool IsGenerated { get; set; }

        public bool IsCancelled { get; set; }

        public bool IsCancelledSAT { get; set; }

        /// <summary>
        /// Stays DateTime.MinValue unless set, whatever IsCancelled holds; nothing here links the
        /// two.
        /// </summary>
        public DateTime CancelledOn { get; set; }

        public string Serie { get; set; }

        public DateTime FechaTimbrado { get; set; }

        /// <summary>
        /// RetencionesEntity also declares Id and BookId, and nothing here copies values between
        /// the two.
        /// </summary>
        public int Id { get; set; }

        public int BookId { get; set; }

        #region Complemento de Impuestos

        public string SelloSAT { get; set; }

        public string CertificadoSAT { get; set; }

        /// <summary>
        /// The identifier contains an accented ó, so every reference has to use that exact
        /// character.
        /// </summary>
        public string CveDescripción { get; set; }

        public decimal ImpRetenidos { get; set; }

        public string Periodo { get; set; }
        #endregion

        /// <summary>
        /// What counts here is each constant's value, not its name, and several values differ from
        /// the property they go with: FolioInt has "Folio", CveRetenc has "CveRet", DescRetenc has
        /// "Descr" and Id has "num_doc". Casing is mixed, and IsCancelledSAT and BookId have no
        /// constant.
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
            public const string LugarExpRetenc = "LugarExpRetenc";
            public const string Descripcion = "Descr";
            public const string UUID = "uuid";
            public const string xml = "xml";
            public const string IsGenerated = "isGenerated";
            public const string IsCancelled = "isCancelled";
            public const string CancelledOn = "cancelledOn";
            public const string Serie = "serie";
            public const string FechaTimb = "FechaTimb";
            public const string Id = "num_doc";
            #region Complemento Retenciones

            public const string SelloSAT = "SelloSAT";
            public const string CertificadoSAT = "CertSAT";
            public const string CveDescript = "CveDescript";
            public const string ImpRetenidos = "ImpRetenidos";
            public const string Periodo = "Periodo";

            #endregion
        }
    }
}
