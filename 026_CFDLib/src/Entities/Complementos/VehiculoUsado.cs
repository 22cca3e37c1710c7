/*
 * Two data entities for used-vehicle complements, each a set of private fields behind pass-through
 * properties. Their constructors replace the language defaults with known starting values: numeric
 * fields become 0, strings become string.Empty rather than null, Version is fixed per class, and
 * the customs date is set to the current local time. Nothing validates or derives values, so
 * callers overwrite whichever defaults they need.
 */
using System;

namespace CFDLib.Entities.Complementos
{
	/// <summary>
	/// http://omawww.sat.gob.mx/tramitesyservicios/vehiculo_usado/Paginas/Anexo_Factura_del_Vehiculo_Usado_100215.pdf
	/// Estructura del Entity para Venta de Vehiculo Usado Persona Física
	/// </summary>
	public class VehiculoUsadoEntity
	{
		#region Vs 1.0
		/// <summary>
		/// Fields of the 1.0 layout. MontoAdquisicion, MontoEnajenacion and Valor are stored
		/// independently, with no computed relation between them.
		/// </summary>
		private int _ID;
		private string _version;
		private decimal _montoAdquisicion;
		private decimal _montoEnajenacion;
		private string _claveVehicular;
		private string _marca;
		private string _tipo;
		private string _modelo;
		private string _numeroMotor;
		private string _numeroSerie;
		private string _niv;
		private decimal _valor;
		private string _aduanaNumero;
		/// <summary>
		/// Unlike the string fields, this is a value type, so it can never be null and always holds
		/// some date.
		/// </summary>
		private DateTime _aduanaFecha;
		private string _aduana;
		#endregion Vs 1.0

		#region Propiedades
		public int Id { get => _ID; set => _ID = value; }
		public string Version { get => _version; set => _version = value; }
		public decimal MontoAdquisicion { get => _montoAdquisicion; set => _montoAdquisicion = value; }
		public decimal MontoEnajenacion { get => _montoEnajenacion; set => _montoEnajenacion = value; }
		public string ClaveVehicular { get => _claveVehicular; set => _claveVehicular = value; }
		public string Marca { get => _marca; set => _marca = value; }
		public string Tipo { get => _tipo; set => _tipo = value; }
		public string Modelo { get => _modelo; set => _modelo = value; }
		public string NumeroMotor { get => _numeroMotor; set => _numeroMotor = value; }
		public string NumeroSerie { get => _numeroSerie; set => _numeroSerie = value; }
		public string NIV { get => _niv; set => _niv = value; }
		public decimal Valor { get => _valor; set => _valor = value; }
		public string AduanaNumero { get => _aduanaNumero; set => _aduanaNumero = value; }
		public DateTime AduanaFecha { get => _aduanaFecha; set => _aduanaFecha = value; }
		public string Aduana { get => _aduana; set => _aduana = value; }
		#endregion Propiedades

		#region Constructor
		/// <summary>
		/// Sets every field explicitly, so on a new instance the string properties read back as
		/// empty text instead of null.
		/// </summary>
		public VehiculoUsadoEntity()
		{
			_ID = 0;  // Registro vehiculo
			// Default version for this class; VentaVehiculosEntity uses "1.1" instead.
			_version = "1.0";
			_montoAdquisicion = 0;
			_montoEnajenacion = 0;
			_claveVehicular = string.Empty;
			_marca = string.Empty;
			_tipo = string.Empty;
			_modelo = string.Empty;
			_numeroMotor = string.Empty;
			_numeroSerie = string.Empty;
			_niv = string.Empty;
			_valor = 0;
			_aduanaNumero = string.Empty;
			// DateTime.Now reads the machine's local clock at construction, so two instances
			// created at different moments carry different dates until a caller overwrites
			// AduanaFecha.
			_aduanaFecha = DateTime.Now;
			_aduana = string.Empty; ;
		}
		#endregion Constructor
	}

	/// <summary>
	/// http://omawww.sat.gob.mx/tramitesyservicios/vehiculo_usado/Paginas/Anexo_Factura_del_Vehiculo_Usado_100215.pdf
	/// Estructura del Entity para Venta de Vehículos Persona Moral
	/// </summary>
	public class VentaVehiculosEntity
	{
		#region Vs. 1.0, Vs 1.1
		/// <summary>
		/// A reduced field set compared with VehiculoUsadoEntity: it has no MontoAdquisicion,
		/// Marca, Modelo or NumeroMotor, only the vehicle key, NIV and customs details.
		/// </summary>
		private int _ID;
		private string _version;
		private string _claveVehicular;
		private string _niv;
		private string _aduanaNumero;
		private DateTime _aduanaFecha;
		private string _aduana;
		#endregion Vs. 1.0, Vs 1.1

		#region Propiedades
		public int Id { get => _ID; set => _ID = value; }
		public string Version { get => _version; set => _version = value; }
		public string ClaveVehicular { get => _claveVehicular; set => _claveVehicular = value; }
		public string NIV { get => _niv; set => _niv = value; }
		public string AduanaNumero { get => _aduanaNumero; set => _aduanaNumero = value; }
		public DateTime AduanaFecha { get => _aduanaFecha; set => _aduanaFecha = value; }
		public string Aduana { get => _aduana; set => _aduana = value; }
		#endregion Propiedades

		#region Constructor
		/// <summary>
		/// Same initialisation pattern as VehiculoUsadoEntity, with Version set to "1.1" and
		/// AduanaFecha set to the local time of construction.
		/// </summary>
		public VentaVehiculosEntity()
		{
			_ID = 0;  // Registro vehiculo
			_version = "1.1";
			_claveVehicular = string.Empty;
			_niv = string.Empty;
			_aduanaNumero = string.Empty;
			_aduanaFecha = DateTime.Now;
			_aduana = string.Empty;
		}
		#endregion Constructor
	}
}
