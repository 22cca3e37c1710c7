/*
 * Request objects for the WsSmarter service, covering stamping, cancellation, relation lookup,
 * pending lists, and accepting or rejecting received invoices. Every request carries a Token and
 * an ISproduction flag. The requests that need credentials also carry base64 key, certificate or
 * pfx strings, and some add a password. The classes hold data only and compute nothing.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
// Object model written from the callers in CFDLib and the VB parts.
namespace CFDLib.PAC.WsSmarter.Dto
{
    /// <summary>
    /// An enum used as an XML attribute is written by member name, e.g. v4 as "v4". v3 is the zero
    /// value, so a StampRequest with Version unset carries v3.
    /// </summary>
    public enum eStampTypes
    {
        v3,
        v4
    }

    /// <summary>
    /// Accept is the zero value, so an AcceptRejectItem whose action is never set carries Accept.
    /// </summary>
    public enum eAcceptReject
    {
        Accept,
        Reject
    }

    [Serializable]
    public class CancelationRequest
    {
        [XmlAttribute] public string Token { get; set; }
        [XmlAttribute] public string RfcEmisor { get; set; }
        [XmlAttribute] public string UUID { get; set; }
        [XmlAttribute] public string B64Key { get; set; }
        [XmlAttribute] public string B64Cert { get; set; }
        [XmlAttribute] public string b64Pfx { get; set; }
        [XmlAttribute] public string Motivo { get; set; }
        [XmlAttribute] public string Password { get; set; }
        /// <summary>
        /// A bool defaults to false, so ISproduction stays false unless the caller sets it.
        /// </summary>
        [XmlAttribute] public bool ISproduction { get; set; }
        [XmlAttribute] public string FolioSustitucion { get; set; }
    }

    [Serializable]
    public class RelationsRequest
    {
        [XmlAttribute] public bool ISproduction { get; set; }
        [XmlAttribute] public string RfcEmisor { get; set; }
        [XmlAttribute] public string UUID { get; set; }
        [XmlAttribute] public string Token { get; set; }
        [XmlAttribute] public string Password { get; set; }
        [XmlAttribute] public string B64Cert { get; set; }
        [XmlAttribute] public string B64Key { get; set; }
        [XmlAttribute] public string b64Pfx { get; set; }
    }

    [Serializable]
    public class AcceptRejectRequest
    {
        [XmlAttribute] public bool ISproduction { get; set; }
        [XmlAttribute] public string RfcReceptor { get; set; }
        /// <summary>
        /// Each item pairs one uuid with its own action, so a single request can accept some UUIDs
        /// and reject others. The list is written as a UUIDs wrapper of AcceptRejectItem elements.
        /// </summary>
        public List<AcceptRejectItem> UUIDs { get; set; }
        [XmlAttribute] public string Token { get; set; }
        [XmlAttribute] public string Password { get; set; }
        [XmlAttribute] public string B64Cert { get; set; }
        [XmlAttribute] public string B64Key { get; set; }
    }

    [Serializable]
    public class AcceptRejectItem
    {
        [XmlAttribute] public string uuid { get; set; }
        [XmlAttribute] public eAcceptReject action { get; set; }
    }

    [Serializable]
    public class PendingsRequest
    {
        [XmlAttribute] public bool ISproduction { get; set; }
        [XmlAttribute] public string RfcReceptor { get; set; }
        [XmlAttribute] public string Token { get; set; }
    }

    [Serializable]
    public class StampRequest
    {
        /// <summary>
        /// The invoice XML is held as an attribute value, so the serializer escapes its markup
        /// characters when writing it.
        /// </summary>
        [XmlAttribute] public string XML { get; set; }
        [XmlAttribute] public bool ISproduction { get; set; }
        [XmlAttribute] public eStampTypes Version { get; set; }
        [XmlAttribute] public string Token { get; set; }
    }
}
