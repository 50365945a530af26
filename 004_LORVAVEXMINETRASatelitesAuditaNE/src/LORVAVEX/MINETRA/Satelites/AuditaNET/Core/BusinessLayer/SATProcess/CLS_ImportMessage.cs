/*
 * Holds an import message's title and content plus a counter and total, from which Progress
 * derives a rounded percentage; each read of Counter advances it.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess {
    using System;

    public class CLS_ImportMessage {

        private int _Counter = 0;
        private int _Progress = 0;

        public string Title { get; set; }
        public string Content { get; set; }
        /// <summary>
        /// Each read increments first, so after setting 0 the first read returns 1.
        /// </summary>
        public int Counter { get { return ++this._Counter; } set { this._Counter = value; } }
        public int Total { get; set; }
        public int Progress
        {
            get
            {
                // Uses the stored count without advancing it, e.g. count 3 of Total 4 gives 75.
                this._Progress = (int)Math.Round((double)( this._Counter * 100 ) / (double)Total);
                return this._Progress;
            }
            set
            {
                this._Progress = value;
            }
        }
    }
}
