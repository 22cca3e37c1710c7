using System;

namespace CFDLib.Entities
{
    /// <summary>
    /// Contiene la información de las horas extra. 
    /// </summary>
    [Serializable]
    public class HoraExtraEntity
    {
        private int _Dias;
        private string _TipoHoras;
        /// <summary>
        /// Whole hours only. Fractional overtime cannot be represented.
        /// </summary>
        private int _HorasExtra;
        /// <summary>
        /// Stored as given and not derived from the hours or days.
        /// </summary>
        private decimal _ImportePagado;

        /// <summary>
        /// Propiedad que expone la cantidad de días en las horas extras
        /// </summary>
        public int Dias
        {
            get { return _Dias; }
            set { _Dias = value; }
        }

        /// <summary>
        /// Propiedad que expone el tipo de horas.
        /// </summary>
        public string TipoHoras
        {
            get { return _TipoHoras; }
            set { _TipoHoras = value; }
        }

        /// <summary>
        /// Propiedad que expone las horas extra.
        /// </summary>
        public int HorasExtra
        {
            get { return _HorasExtra; }
            set { _HorasExtra = value; }
        }

        /// <summary>
        /// Propiedad que expone el importe pagado por concepto de horas extra.
        /// </summary>
        public decimal ImportePagado
        {
            get { return _ImportePagado; }
            set { _ImportePagado = value; }
        }


        /// <summary>
        /// Constructor de la clase.
        /// </summary>
        public HoraExtraEntity()
        {
            _Dias = 0;
            _HorasExtra = 0;
            _ImportePagado = 0;
            _TipoHoras = string.Empty;
        }
    }
}
