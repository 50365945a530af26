using System;

namespace SATProcessCore.EntityObjects.WebScraping
{
    /// <summary>
    /// Info object for table: ScrapingControl 
    /// </summary>
    public class CLS_ScrapingControl_Info
    {
        /// <summary>
        /// Gets or sets column value Id found in table ScrapingControl
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// Gets or sets column value ProjectId found in table ScrapingControl
        /// </summary>
        public int ProjectId { get; set; }

        /// <summary>
        /// Gets or sets column value CurrentDay found in table ScrapingControl
        /// </summary>
        public DateTime CurrentDay { get; set; }

        /// <summary>
        /// Gets or sets column value TotalDownloaded found in table ScrapingControl
        /// </summary>
        public int TotalDownloaded { get; set; }

        /// <summary>
        /// Gets or sets column value Available found in table ScrapingControl
        /// </summary>
        public bool Available { get; set; }

        /// <summary>
        /// Column names found in table ScrapingControl
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// Gets the name of the column Id found in table ScrapingControl
            /// </summary>
            public const string Id = "NUM_DOC";
            /// <summary>
            /// Gets the name of the column ProjectId found in table ScrapingControl
            /// </summary>
            public const string ProjectId = "ProjectId";
            /// <summary>
            /// Gets the name of the column CurrentDay found in table ScrapingControl
            /// </summary>
            public const string CurrentDay = "CurrentDay";
            /// <summary>
            /// Gets the name of the column TotalDownloaded found in table ScrapingControl
            /// </summary>
            public const string TotalDownloaded = "TotalDownloaded";
            /// <summary>
            /// Gets the name of the column Available found in table ScrapingControl
            /// </summary>
            public const string Available = "Available";
        }
    }

}
