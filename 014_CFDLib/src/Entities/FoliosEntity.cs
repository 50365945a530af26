/*
 * Holds a folio record: an approval number and year, a first, last and next folio, an Rfc, a Serie
 * and a SerialKey. Every number starts at zero and every string at string.Empty, and the setters
 * store values without checks. Nothing here advances NextFolio or keeps it between FirstFolio and
 * LastFolio, so callers that rely on that ordering must enforce it themselves.
 */
namespace CFDLib.Entities
{
    public class FoliosEntity
    {
        public FoliosEntity()
        {
            this.approvalNumber = 0;
            this.approvalYear = 0;
            this.firstFolio = 0;
            this.lastFolio = 0;
            this.nextFolio = 0;
            this.rfc = string.Empty;
            this.serie = string.Empty;
            // Unlike the other fields, this one is set through its property. The setter only
            // stores the value, so the result is the same.
            this.SerialKey = string.Empty;
        }

        #region Propiedades de la Entidad
        public int ApprovalNumber
        {
            get
            {
                return this.approvalNumber;
            }
            set
            {
                this.approvalNumber = value;
            }
        }

        public int ApprovalYear
        {
            get
            {
                return this.approvalYear;
            }
            set
            {
                this.approvalYear = value;
            }
        }

        /// <summary>
        /// The folio values are long while the approval fields are int, so folios can go past int's
        /// limit of 2,147,483,647.
        /// </summary>
        public long FirstFolio
        {
            get
            {
                return this.firstFolio;
            }
            set
            {
                this.firstFolio=value;
            }
        }

        public long LastFolio
        {
            get
            {
                return this.lastFolio;
            }
            set
            {
                this.lastFolio=value;
            }
        }

        public long NextFolio
        {
            get
            {
                return this.nextFolio;
            }
            set
            {
                this.nextFolio=value;
            }
        }

        public string Rfc
        {
            get
            {
                return this.rfc;
            }
            set
            {
                this.rfc=value;
            }
        }

        public string Serie
        {
            get
            {
                return this.serie;
            }
            set
            {
                this.serie=value;
            }
        }

        public string SerialKey
        {
            get
            {
                return this.serialKey;
            }
            set
            {
                serialKey=value;
            }
        }
        #endregion

        #region Campos privados
        private int approvalNumber;
        private int approvalYear;
        private long firstFolio;
        private long lastFolio;
        private long nextFolio;
        private string rfc;
        private string serie;
        private string serialKey;
        #endregion
    }
}
