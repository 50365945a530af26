/*
 * Data holder for a retail complement attached to a Comprobante, with one derived value. Whenever
 * referenceDate is set, its setter also rebuilds FechaFormatted, so the two always change
 * together. The constructor routes its starting date through that setter, which gives a new
 * instance the local current time and a matching FechaFormatted. The remaining strings start empty
 * and the amounts start at 0.0.
 */
using System;

namespace CFDLib.Entities.Cfd33
{
    public class ComplementoDetallista
    {
        private string _documentStructureVersion;
        private string _referenceIdentification;
        /// <summary>
        /// Written only by the referenceDate setter, which keeps _fechaFormatted in step with it.
        /// </summary>
        private DateTime _referenceDate;
        private string _fechaFormatted;
        private string _glnBuyer;
        private string _glnOfSeller;
        private string _alternatePartyIdentification;
        private string _specialServicesTypeOfTotalAllowanceCharge;
        /// <summary>
        /// These amounts are double, unlike the decimal amounts used in Comprobante.
        /// </summary>
        private double _amountTotalAmount;
        private double _amountOfTotalAllowanceCharge;

        public string documentStructureVersion
        {
            get => this._documentStructureVersion;
            set => this._documentStructureVersion = value;
        }

        public string referenceIdentification
        {
            get => this._referenceIdentification;
            set => this._referenceIdentification = value;
        }

        public DateTime referenceDate
        {
            get => this._referenceDate;
            set
            {
                this._referenceDate = value;
                // The date is passed through ToString with the result of h.a(1650508847). Then
                // every space becomes 'T' and every '/' becomes '-', so formatted text such as
                // '01/02 03' would come out as '01-02T03'.
                this._fechaFormatted = this._referenceDate.ToString(h.a(1650508847)).Replace(' ', 'T').Replace('/', '-');
            }
        }

        /// <summary>
        /// Read-only. The only way to change it is to assign referenceDate.
        /// </summary>
        public string FechaFormatted => this._fechaFormatted;

        public string glnBuyer
        {
            get => this._glnBuyer;
            set => this._glnBuyer = value;
        }

        public string glnOfSeller
        {
            get => this._glnOfSeller;
            set => this._glnOfSeller = value;
        }

        public string alternatePartyIdentification
        {
            get => this._alternatePartyIdentification;
            set => this._alternatePartyIdentification = value;
        }

        public double amountTotalAmount
        {
            get => this._amountTotalAmount;
            set => this._amountTotalAmount = value;
        }

        public string specialServicesTypeOfTotalAllowanceCharge
        {
            get => this._specialServicesTypeOfTotalAllowanceCharge;
            set => this._specialServicesTypeOfTotalAllowanceCharge = value;
        }

        public double amountOfTotalAllowanceCharge
        {
            get => this._amountOfTotalAllowanceCharge;
            set => this._amountOfTotalAllowanceCharge = value;
        }

        public ComplementoDetallista()
        {
            // Strings start as empty rather than null, so readers of a fresh instance get text
            // without null checks.
            this._documentStructureVersion = string.Empty;
            this._referenceIdentification = string.Empty;
            // Assigned through the setter, so FechaFormatted is built from the start.
            this.referenceDate = DateTime.Now;
            this._glnBuyer = string.Empty;
            this._glnOfSeller = string.Empty;
            this._alternatePartyIdentification = string.Empty;
            this._amountTotalAmount = 0.0;
            this._specialServicesTypeOfTotalAllowanceCharge = string.Empty;
            this._amountOfTotalAllowanceCharge = 0.0;
        }

    }
}
