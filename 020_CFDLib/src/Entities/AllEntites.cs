/*
 * Plain data holders: one for certificate metadata and one for the values of a detallista
 * complement, with no link between the two classes. CertificadoEntity keeps Active in step with
 * its validity window by recomputing it inside both date setters, so whichever date is assigned
 * last decides the flag, using the clock at that moment. ComplementoDetallistaEntity builds a
 * formatted copy of its reference date whenever that date is set, and exposes the copy read-only.
 */
using System;

namespace CFDLib.Entities
{
    #region Security
    /// <summary>
    /// Holds certificate metadata. Active is recomputed whenever ValidFrom or ValidTo is set, from
    /// the combination of both checks.
    /// </summary>
    public class CertificadoEntity
    {
        private int m_ID;
        private string m_SerialNumber;
        private DateTime m_ValidFrom;
        private DateTime m_ValidTo;
        private string m_Data;
        /// <summary>
        /// A snapshot of the validity check taken when a date was last assigned. It does not change
        /// on its own as time passes, and the Active setter can overwrite it until the next date
        /// assignment.
        /// </summary>
        private bool m_Active;
        private int m_State;

        public int Id
        {
            get { return m_ID; }
            set { m_ID = value; }
        }

        public string SerialNumber
        {
            // The value is trimmed on every read, so a value stored with padding comes back
            // without it. The constructor starts it as an empty string.
            get { return m_SerialNumber.Trim(); }
            set { m_SerialNumber = value; }
        }

        public DateTime ValidFrom
        {
            get { return m_ValidFrom; }
            set
            {
                // Both dates start at DateTime.MinValue, so setting ValidFrom alone compares
                // against a ValidTo of MinValue and yields false. For example, ValidFrom one day
                // ago with ValidTo unset gives false; setting ValidTo one year ahead afterwards
                // turns Active true.
                m_ValidFrom = value;
                // Active is true only while the current time lies between ValidFrom and ValidTo.
                if(DateTime.Now >= m_ValidFrom && DateTime.Now <= m_ValidTo)
                {
                    m_Active = true;
                }
                else
                {
                    m_Active = false;
                }
            }
        }

        public DateTime ValidTo
        {
            get { return m_ValidTo; }
            set 
            { 
                // This is the same test as in the ValidFrom setter with the operands swapped. Both
                // bounds are inclusive.
                m_ValidTo = value;
                if(DateTime.Now <= m_ValidTo && DateTime.Now >= m_ValidFrom)
                {
                    m_Active = true;
                }
                else
                {
                    m_Active = false;
                }
            }
        }

        public string Data
        {
            get { return m_Data; }
            set { m_Data = value; }
        }

        /// <summary>
        /// A value written here lasts only until ValidFrom or ValidTo is assigned again.
        /// </summary>
        public bool Active
        {
            get { return m_Active; }
            set { m_Active = value; }
        }

        public int State
        {
            get { return m_State; }
            set { m_State = value; }
        }
        /// <summary>
        /// The constructor does not initialise this, so it defaults to 0. It plays no part in the
        /// Active calculation.
        /// </summary>
        public int PrivateKeyLength { get; set; }

        /// <summary>
        /// Both dates start at DateTime.MinValue, so a new instance stays inactive until a validity
        /// window that covers the current time is assigned.
        /// </summary>
        public CertificadoEntity() 
        {
            m_ID = 0;
            m_SerialNumber = string.Empty;
            m_ValidFrom = DateTime.MinValue;
            m_ValidTo = DateTime.MinValue;
            m_Data = string.Empty;
            m_Active = false;
            m_State = 0;
        }
    }

    #endregion
    #region Complementos

    /// <summary>
    /// Apart from referenceDate, every property stores and returns its backing field unchanged;
    /// several property names differ from their field names, such as glnBuyer for _glnOfBuyer.
    /// </summary>
    public class ComplementoDetallistaEntity
    {
        #region Miembros
        private string _documentStructureVersion;
        private string _referenceIdentificationOfOrderIdentification;
        private DateTime _referenceDateOfOrderIdentification;
        /// <summary>
        /// Only the referenceDate setter fills this in. The constructor writes the date field
        /// directly, so this stays null until referenceDate is assigned.
        /// </summary>
        private string _fechaFormatted;
        private string _glnOfBuyer;
        private string _glnOfSeller;
        private string _alternatePartyIdentificationOfSeller;
        private string _specialServicesTypeOfAllowanceCharge;
        private double _amountOftotalAmount;
        private double _amountOfTotalAlowanceCharge;
        #endregion
        #region Propiedades

        public string documentStructureVersion
        {
            get { return _documentStructureVersion; }
            set { _documentStructureVersion = value; }
        }

        public string referenceIdentification
        {
            get { return _referenceIdentificationOfOrderIdentification; }
            set { _referenceIdentificationOfOrderIdentification = value; }
        }

        public DateTime referenceDate
        {
            get { return _referenceDateOfOrderIdentification; }
            set
            {
                _referenceDateOfOrderIdentification = value;
                // The "s" pattern gives yyyy-MM-ddTHH:mm:ss, with no time zone and no fractional
                // seconds. The Replace calls turn any space into T and any slash into a dash.
                _fechaFormatted = _referenceDateOfOrderIdentification.ToString("s").Replace(' ', 'T').Replace('/', '-');
            }
        }

        /// <summary>
        /// This is read-only; the only way to change it is to assign referenceDate.
        /// </summary>
        public string FechaFormatted
        {
            get { return _fechaFormatted; }
        }

        public string glnBuyer
        {
            get { return _glnOfBuyer; }
            set { _glnOfBuyer = value; }
        }

        public string glnOfSeller
        {
            get { return _glnOfSeller; }
            set { _glnOfSeller = value; }
        }

        public string alternatePartyIdentification
        {
            get { return _alternatePartyIdentificationOfSeller; }
            set { _alternatePartyIdentificationOfSeller = value; }
        }

        public double amountTotalAmount
        {
            get { return _amountOftotalAmount; }
            set { _amountOftotalAmount = value; }
        }

        public string specialServicesTypeOfTotalAllowanceCharge
        {
            get { return _specialServicesTypeOfAllowanceCharge; }
            set { _specialServicesTypeOfAllowanceCharge = value; }
        }

        public double amountOfTotalAllowanceCharge
        {
            get { return _amountOfTotalAlowanceCharge; }
            set { _amountOfTotalAlowanceCharge = value; }
        }

        #endregion
        #region Constructores

        public ComplementoDetallistaEntity()
        {
            _documentStructureVersion = string.Empty;
            _referenceIdentificationOfOrderIdentification = string.Empty;
            // Sets the reference date to the construction time without going through the setter,
            // so FechaFormatted is not produced here.
            _referenceDateOfOrderIdentification = DateTime.Now;
            _glnOfBuyer = string.Empty;
            _glnOfSeller = string.Empty;
            _alternatePartyIdentificationOfSeller = string.Empty;
            _amountOftotalAmount = 0;
            _specialServicesTypeOfAllowanceCharge = string.Empty;
            _amountOfTotalAlowanceCharge = 0;
        }

        #endregion
    }

    #endregion
}
