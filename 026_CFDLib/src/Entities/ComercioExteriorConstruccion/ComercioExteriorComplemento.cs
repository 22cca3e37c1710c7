/*
 * Plain data holders for a foreign-trade complement. CLS_ComercioExteriorEntity is the root: it
 * links one issuer, one owner, one receiver and one recipient object, plus a list of goods, and
 * each good carries its own list of specific descriptions. Every class is a set of private fields
 * behind pass-through get/set properties, with no constructors, checks or computed values. Callers
 * build the graph themselves, and whatever they assign is read back unchanged. Reference members
 * (strings, nested objects and lists) start as null, and numeric members start at zero.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities.ComercioExteriorConstruccion
{
	/// <summary>
	/// http://omawww.sat.gob.mx/tramitesyservicios/Paginas/anexo_20_version_3_3.htm
	/// Estructura del Entity para Comercio Exterior
	/// </summary>
	public class CLS_Propietario
	{
		private string _PropietarioNumRegIdTrib;
		private string _ResidenciaFiscal;
		public string PropietarioNumRegIdTrib { get => _PropietarioNumRegIdTrib; set => _PropietarioNumRegIdTrib = value; }
		public string ResidenciaFiscal { get => _ResidenciaFiscal; set => _ResidenciaFiscal = value; }
	}

	/// <summary>
	/// Root of the complement graph. Nested objects are held by reference, so a CLS_Domicilio or
	/// CLS_Mercancia assigned here is still shared with any other code that holds it.
	/// </summary>
	public class CLS_ComercioExteriorEntity
	{
		private string m_Version;
		private string _MotivoTraslado;
		private string _TipoOperacion;
		private string _ClaveDePedimento;
		/// <summary>
		/// Nullable so that a missing value stays null instead of reading as 0.
		/// </summary>
		private int? _CertificadoOrigen;
		private string _NumCertificadoOrigen;
		private string _NumeroExportadorConfiable;
		private string _Incoterm;
		/// <summary>
		/// Nullable for the same reason as _CertificadoOrigen, so null and 0 stay distinct.
		/// </summary>
		private int? _Subdivision;
		private string _Observaciones;
		/// <summary>
		/// Both USD amounts are plain decimals that default to 0. They are stored as given and are
		/// not derived from the Mercancias entries.
		/// </summary>
		private decimal _TipoCambioUSD;
		private decimal _TotalUSD;
		private CLS_Emisor _Emisor;
		private CLS_Propietario _Propietario;
		private CLS_Receptor _Receptor;
		private CLS_Destinatario _Destinatario;
		/// <summary>
		/// Null until a caller assigns a list, so code that iterates Mercancias must handle that
		/// case.
		/// </summary>
		private List<CLS_Mercancia> _Mercancias;

		public string Version { get => m_Version; set => m_Version = value; }
		public string MotivoTraslado { get => _MotivoTraslado; set => _MotivoTraslado = value; }
		public string TipoOperacion { get => _TipoOperacion; set => _TipoOperacion = value; }
		public string ClaveDePedimento { get => _ClaveDePedimento; set => _ClaveDePedimento = value; }
		public int? CertificadoOrigen { get => _CertificadoOrigen; set => _CertificadoOrigen = value; }
		public string NumCertificadoOrigen { get => _NumCertificadoOrigen; set => _NumCertificadoOrigen = value; }
		public string NumeroExportadorConfiable { get => _NumeroExportadorConfiable; set => _NumeroExportadorConfiable = value; }
		public string Incoterm { get => _Incoterm; set => _Incoterm = value; }
		public int? Subdivision { get => _Subdivision; set => _Subdivision = value; }
		public string Observaciones { get => _Observaciones; set => _Observaciones = value; }
		public decimal TipoCambioUSD { get => _TipoCambioUSD; set => _TipoCambioUSD = value; }
		public decimal TotalUSD { get => _TotalUSD; set => _TotalUSD = value; }
		public CLS_Emisor Emisor { get => _Emisor; set => _Emisor = value; }
		public CLS_Propietario Propietario { get => _Propietario; set => _Propietario = value; }
		public CLS_Receptor Receptor { get => _Receptor; set => _Receptor = value; }
		public CLS_Destinatario Destinatario { get => _Destinatario; set => _Destinatario = value; }
		public List<CLS_Mercancia> Mercancias { get => _Mercancias; set => _Mercancias = value; }
	}

	/// <summary>
	/// Issuer data for the complement: a Curp string and an address object, both null until set.
	/// </summary>
	public class CLS_Emisor
	{
		private string _Curp;
		private CLS_Domicilio _Domicilio;
		public string Curp { get => _Curp; set => _Curp = value; }
		public CLS_Domicilio Domicilio { get => _Domicilio; set => _Domicilio = value; }
	}

	/// <summary>
	/// Recipient record; unlike CLS_Receptor, it also carries Rfc and Nombre.
	/// </summary>
	public class CLS_Destinatario
	{
		private string _NumRegIdTrib;
		private string _Rfc;
		private string _Curp;
		private string _Nombre;
		private CLS_Domicilio _Domicilio;
		public string NumRegIdTrib { get => _NumRegIdTrib; set => _NumRegIdTrib = value; }
		public string Rfc { get => _Rfc; set => _Rfc = value; }
		public string Curp { get => _Curp; set => _Curp = value; }
		public string Nombre { get => _Nombre; set => _Nombre = value; }
		public CLS_Domicilio Domicilio { get => _Domicilio; set => _Domicilio = value; }
	}

	public class CLS_Mercancia
	{
		private string _NoIdentificacion;
		private string _FraccionArancelaria;
		private decimal _CantidadAduana;
		private string _UnidadAduana;
		private decimal _ValorUnitarioAduana;
		private decimal _ValorDolares;
		/// <summary>
		/// Null until assigned, like every list in these classes.
		/// </summary>
		private List<CLS_DescripcionEspecifica> _DescripcionesEspecificas;

		public string NoIdentificacion { get => _NoIdentificacion; set => _NoIdentificacion = value; }
		public string FraccionArancelaria { get => _FraccionArancelaria; set => _FraccionArancelaria = value; }
		public decimal CantidadAduana { get => _CantidadAduana; set => _CantidadAduana = value; }
		public string UnidadAduana { get => _UnidadAduana; set => _UnidadAduana = value; }
		public decimal ValorUnitarioAduana { get => _ValorUnitarioAduana; set => _ValorUnitarioAduana = value; }
		public decimal ValorDolares { get => _ValorDolares; set => _ValorDolares = value; }
		public List<CLS_DescripcionEspecifica> DescripcionesEspecificas { get => _DescripcionesEspecificas; set => _DescripcionesEspecificas = value; }
	}

	/// <summary>
	/// Receiver record with the same Curp, NumRegIdTrib and address shape as CLS_Destinatario, but
	/// without Rfc or Nombre.
	/// </summary>
	public class CLS_Receptor
	{
		private string _Curp;
		private string _NumRegIdTrib;
		private CLS_Domicilio _Domicilio;
		public string Curp { get => _Curp; set => _Curp = value; }
		public string NumRegIdTrib { get => _NumRegIdTrib; set => _NumRegIdTrib = value; }
		public CLS_Domicilio Domicilio { get => _Domicilio; set => _Domicilio = value; }
	}
}
