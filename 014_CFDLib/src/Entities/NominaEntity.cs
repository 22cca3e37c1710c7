/*
 * Holds one record's values in plain get/set properties: codes and identifiers as strings, dates
 * as DateTime, amounts as decimal, two int values, and four nested parts, a PercepcionesEntity, a
 * DeduccionesEntity and two lists. Nothing is computed or checked, and each property just reads
 * and writes its own backing field. There is no constructor, so a new instance has null strings,
 * nested parts and lists, zero numbers and DateTime.MinValue dates. Callers fill it property by
 * property before anything reads it.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities
{
    /// <summary>
    /// No setter checks format, range or date order, so a FechaFinalPago earlier than
    /// FechaInicialPago is stored exactly as given.
    /// </summary>
    public class NominaEntity
    {
        private string _Version;
        private string _RegistroPatronal;
        private string _NumEmpleado;
        private string _Curp;
        /// <summary>
        /// TipoRegimen and Antiguedad are int while the other codes are strings, so any text
        /// formatting of these two has to be applied by the code that writes them out.
        /// </summary>
        private int _TipoRegimen;
        private string _NumSeguridadSocial;
        /// <summary>
        /// The payment dates and FechaInicioRelLaboral stay DateTime.MinValue until set, and that
        /// is a valid DateTime, so an unset date can't be found with a null check.
        /// </summary>
        private DateTime _FechaPago;
        private DateTime _FechaInicialPago;
        private DateTime _FechaFinalPago;
        /// <summary>
        /// NumDiasPagados is decimal, so fractional days such as 14.5 are stored exactly.
        /// </summary>
        private decimal _NumDiasPagados;
        private string _Departamento;
        private string _Clabe;
        private string _Banco;
        private DateTime _FechaInicioRelLaboral;
        private int _Antiguedad;
        private string _Puesto;
        private string _TipoContrato;
        private string _TipoJornada;
        private string _PeriodicidadPago;
        private decimal _SalarioBaseCotApoor;
        private string _RiesgoPuesto;
        private decimal _SalarioDiarioIntegrado;
        /// <summary>
        /// This field is spelled _PersepcionesEntity while the property that exposes it is
        /// PercepcionesEntity, so search for both spellings when tracing uses.
        /// </summary>
        private PercepcionesEntity _PersepcionesEntity;
        private DeduccionesEntity _DeduccionesEntity;
        /// <summary>
        /// Both lists start null, so assign a list before calling Add or the call throws
        /// NullReferenceException.
        /// </summary>
        private List<IncapacidadEntity> _IncapacidadEntity;
        private List<HoraExtraEntity> _HorasExtraEntity;

        public string Version
        {
            get { return _Version; }
            set { _Version = value; }
        }
        public string RegistroPatronal
        {
            get { return _RegistroPatronal; }
            set { _RegistroPatronal = value; }
        }
        public string NumEmpleado
        {
            get { return _NumEmpleado; }
            set { _NumEmpleado = value; }
        }
        public string Curp
        {
            get { return _Curp; }
            set { _Curp = value; }
        }
        public int TipoRegimen
        {
            get { return _TipoRegimen; }
            set { _TipoRegimen = value; }
        }
        public string NumSeguridadSocial
        {
            get { return _NumSeguridadSocial; }
            set { _NumSeguridadSocial = value; }
        }
        public DateTime FechaPago
        {
            get { return _FechaPago; }
            set { _FechaPago = value; }
        }
        public DateTime FechaInicialPago
        {
            get { return _FechaInicialPago; }
            set { _FechaInicialPago = value; }
        }
        public DateTime FechaFinalPago
        {
            get { return _FechaFinalPago; }
            set { _FechaFinalPago = value; }
        }
        public decimal NumDiasPagados
        {
            get { return _NumDiasPagados; }
            set { _NumDiasPagados = value; }
        }
        public string Departamento
        {
            get { return _Departamento; }
            set { _Departamento = value; }
        }
        public string Clabe
        {
            get { return _Clabe; }
            set { _Clabe = value; }
        }
        public string Banco
        {
            get { return _Banco; }
            set { _Banco = value; }
        }
        public DateTime FechaInicioRelLaboral
        {
            get { return _FechaInicioRelLaboral; }
            set { _FechaInicioRelLaboral = value; }
        }
        public int Antiguedad
        {
            get { return _Antiguedad; }
            set { _Antiguedad = value; }
        }
        public string Puesto
        {
            get { return _Puesto; }
            set { _Puesto = value; }
        }
        public string TipoContrato
        {
            get { return _TipoContrato; }
            set { _TipoContrato = value; }
        }
        public string TipoJornada
        {
            get { return _TipoJornada; }
            set { _TipoJornada = value; }
        }
        public string PeriodicidadPago
        {
            get { return _PeriodicidadPago; }
            set { _PeriodicidadPago = value; }
        }
        public decimal SalarioBaseCotApoor
        {
            get { return _SalarioBaseCotApoor; }
            set { _SalarioBaseCotApoor = value; }
        }
        public string RiesgoPuesto
        {
            get { return _RiesgoPuesto; }
            set { _RiesgoPuesto = value; }
        }
        public decimal SalarioDiarioIntegrado
        {
            get { return _SalarioDiarioIntegrado; }
            set { _SalarioDiarioIntegrado = value; }
        }
        /// <summary>
        /// The getter returns the same instance that was set, so changes made through the returned
        /// object show up in this record.
        /// </summary>
        public PercepcionesEntity PercepcionesEntity
        {
            get { return _PersepcionesEntity; }
            set { _PersepcionesEntity = value; }
        }
        public DeduccionesEntity DeduccionesEntity
        {
            get { return _DeduccionesEntity; }
            set { _DeduccionesEntity = value; }
        }
        public List<IncapacidadEntity> IncapacidadEntity
        {
            get { return _IncapacidadEntity; }
            set { _IncapacidadEntity = value; }
        }
        public List<HoraExtraEntity> HorasExtraEntity
        {
            get { return _HorasExtraEntity; }
            set { _HorasExtraEntity = value; }
        }
    }
}
