using System;

namespace CFDLib.Entities
{
    public class ComplementoDetallistaEntity
    {
        /// <summary>
        /// Each public property reads and writes only its own backing field. The one exception is
        /// referenceDate, whose setter also refreshes Fecha_content.
        /// </summary>
        private string documentStructureVersion_Value;
        private string referenceIdentification_Value;
        private DateTime referenceDate_Value;
        private string Fecha_content;
        private string glnBuyer_Value;
        private string glnOfSeller_Value;
        private string alternatePartyIdentification_Value;
        private double amountTotalAmount_Value;
        private string specialServicesTypeOfTotalAllowanceCharge_Value;
        private double amountOfTotalAllowanceCharge_Value;

        public string documentStructureVersion
        {
            get{ return this.documentStructureVersion_Value; }
            set { this.documentStructureVersion_Value = value; }
        }

        public string referenceIdentification
        {
            get{ return this.referenceIdentification_Value; }
            set{ this.referenceIdentification_Value = value; }
        }

        public DateTime referenceDate
        {
            get{return this.referenceDate_Value;}
            set
            {
                this.referenceDate_Value = value;
                // The formatted text is rebuilt only here, so it follows referenceDate only when
                // the date goes through this setter. The format yields the dashed date, a space
                // and the time, such as yyyy-MM-dd HH:mm:ss. The space is then replaced by 'T'. The
                // ':' in a custom format is the culture's time separator.
                this.Fecha_content = this.referenceDate_Value.ToString("yyyy-MM-dd HH:mm:ss")
                    .Replace(' ', 'T')
                    .Replace('/', '-');

            }
        }

        /// <summary>
        /// The constructor assigns referenceDate through its setter, so this always holds the
        /// text of referenceDate.
        /// </summary>
        public string FechaFormatted
        {
            get{ return this.Fecha_content; }
        }

        public string glnBuyer
        {
            get{ return this.glnBuyer_Value; }
            set{ this.glnBuyer_Value = value; }
        }

        public string glnOfSeller
        {
            get{ return this.glnOfSeller_Value; }
            set{ this.glnOfSeller_Value = value; }
        }

        public string alternatePartyIdentification
        {
            get{ return this.alternatePartyIdentification_Value; }
            set{ this.alternatePartyIdentification_Value = value; }
        }

        public double amountTotalAmount
        {
            get {  return this.amountTotalAmount_Value; }
            set { this.amountTotalAmount_Value = value; }
        }

        public string specialServicesTypeOfTotalAllowanceCharge
        {
            get { return this.specialServicesTypeOfTotalAllowanceCharge_Value; }
            set { this.specialServicesTypeOfTotalAllowanceCharge_Value = value; }
        }

        public double amountOfTotalAllowanceCharge
        {
            get { return this.amountOfTotalAllowanceCharge_Value;}
            set { this.amountOfTotalAllowanceCharge_Value = value; }
        }

        /// <summary>
        /// Strings start empty and amounts start at zero, so no value reads back as null. The
        /// date defaults to the local current time.
        /// </summary>
        public ComplementoDetallistaEntity()
        {
            this.documentStructureVersion_Value = string.Empty;
            this.referenceIdentification_Value = string.Empty;
            this.referenceDate = DateTime.Now;
            this.glnBuyer_Value = string.Empty;
            this.glnOfSeller_Value = string.Empty;
            this.alternatePartyIdentification_Value = string.Empty;
            this.amountTotalAmount_Value = 0;
            this.specialServicesTypeOfTotalAllowanceCharge_Value = string.Empty;
            this.amountOfTotalAllowanceCharge_Value = 0;
        }
    }
}
