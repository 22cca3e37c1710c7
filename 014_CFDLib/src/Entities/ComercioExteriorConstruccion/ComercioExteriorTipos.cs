/*
 * Two attribute-only classes, one for a brand, model, submodel and serial number, the other for a
 * ten-field postal address. Every property is a string attribute, so a null value is omitted and
 * any other value is written as given. Neither class carries an XmlType namespace, so its
 * namespace comes from the member or serializer that uses it.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.Entities.ComercioExteriorConstruccion
{
    [Serializable]
    public class CLS_DescripcionEspecifica
    {
        [XmlAttribute] public string Marca { get; set; }
        [XmlAttribute] public string Modelo { get; set; }
        [XmlAttribute] public string SubModelo { get; set; }
        [XmlAttribute] public string NumeroSerie { get; set; }
    }

    [Serializable]
    public class CLS_Domicilio
    {
        [XmlAttribute] public string Calle { get; set; }
        [XmlAttribute] public string NumeroExterior { get; set; }
        [XmlAttribute] public string NumeroInterior { get; set; }
        [XmlAttribute] public string Colonia { get; set; }
        [XmlAttribute] public string Localidad { get; set; }
        [XmlAttribute] public string Referencia { get; set; }
        [XmlAttribute] public string Municipio { get; set; }
        [XmlAttribute] public string Estado { get; set; }
        [XmlAttribute] public string Pais { get; set; }
        [XmlAttribute] public string CodigoPostal { get; set; }
    }
}
