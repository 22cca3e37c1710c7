/*
 * XmlSerializer classes for the parties of a notarial transaction, with every value written as an
 * attribute. Both CopSC classes add a decimal Porcentaje share to the name, RFC and CURP fields
 * that the single-party classes also have. Nothing here checks that the shares across several
 * parties add up to 100.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.Entities.NotariosPublicosEntity
{
    [Serializable]
    public class DatosEnajenanteCopSC
    {
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string ApellidoPaterno { get; set; }
        [XmlAttribute] public string ApellidoMaterno { get; set; }
        [XmlAttribute] public string RFC { get; set; }
        [XmlAttribute] public string CURP { get; set; }
        /// <summary>
        /// As a decimal, Porcentaje is always written, as 0 when unset; null string fields are left
        /// out.
        /// </summary>
        [XmlAttribute] public decimal Porcentaje { get; set; }
    }

    [Serializable]
    public class DatosAdquirientesCopSC
    {
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string ApellidoPaterno { get; set; }
        [XmlAttribute] public string ApellidoMaterno { get; set; }
        [XmlAttribute] public string RFC { get; set; }
        [XmlAttribute] public string CURP { get; set; }
        [XmlAttribute] public decimal Porcentaje { get; set; }
    }

    [Serializable]
    public class DatosUnEnajenante
    {
        /// <summary>
        /// There is no Porcentaje here, so this single-party shape carries only names and
        /// identifiers.
        /// </summary>
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string ApellidoPaterno { get; set; }
        [XmlAttribute] public string ApellidoMaterno { get; set; }
        [XmlAttribute] public string RFC { get; set; }
        [XmlAttribute] public string CURP { get; set; }
    }

    [Serializable]
    public class DatosUnAdquiriente
    {
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string ApellidoPaterno { get; set; }
        [XmlAttribute] public string ApellidoMaterno { get; set; }
        [XmlAttribute] public string RFC { get; set; }
        [XmlAttribute] public string CURP { get; set; }
    }
}
