/*
 * Holds the values of a retail complement for a CFDI 4.0 document. The constructor sets every
 * string to empty, both amounts to 0 and the reference date to the current local time. Setting
 * referenceDate also recomputes FechaFormatted, the text form of the date, which has no setter of
 * its own. The constructor writes the date field directly, so FechaFormatted stays null until
 * referenceDate is assigned at least once, even though referenceDate already returns a value.
 */
using System;

namespace CFDLib.Entities.Cfd40
{
    public class ComplementoDetallista
    {
        string _documentStructureVersion;
        string _referenceIdentificationOfOrderIdentification;
        /// <summary>
        /// Holds the date behind referenceDate; FechaFormatted is derived from it only through the
        /// property setter.
        /// </summary>
        DateTime _referenceDateOfOrderIdentification;
        string _fechaFormatted;
        string _glnOfBuyer;
        string _glnOfSeller;
        string _alternatePartyIdentificationOfSeller;
        string _specialServicesTypeOfAllowanceCharge;

        /// <summary>
        /// Amounts are stored as double, unlike the decimal totals in Impuestos.
        /// </summary>
        double _amountOftotalAmount;
        double _amountOfTotalAlowanceCharge;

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
            // The "s" pattern gives yyyy-MM-ddTHH:mm:ss with no fraction or offset, and the local
            // time from DateTime.Now is written without its zone; that output already contains 'T'
            // and '-', so the Replace calls leave it unchanged.
            set { _referenceDateOfOrderIdentification = value; _fechaFormatted = _referenceDateOfOrderIdentification.ToString("s").Replace(' ', 'T').Replace('/', '-'); }
        }

        /// <summary>
        /// The property is read-only and reflects the last value assigned to referenceDate, or null
        /// if none was assigned.
        /// </summary>
        public string FechaFormatted
        {
            get
            {
                return _fechaFormatted;
            }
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

        /// <summary>
        /// Assigns the date field directly instead of going through referenceDate, which is why
        /// FechaFormatted starts null.
        /// </summary>
        public ComplementoDetallista()
        {
            _documentStructureVersion = string.Empty;
            _referenceIdentificationOfOrderIdentification = string.Empty;
            _referenceDateOfOrderIdentification = DateTime.Now;
            _glnOfBuyer = string.Empty;
            _glnOfSeller = string.Empty;
            _alternatePartyIdentificationOfSeller = string.Empty;
            _amountOftotalAmount = 0;

            _specialServicesTypeOfAllowanceCharge = string.Empty;
            _amountOfTotalAlowanceCharge = 0;
        }
    }
}
