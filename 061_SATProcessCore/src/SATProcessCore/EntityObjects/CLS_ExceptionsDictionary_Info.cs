namespace SATProcessCore.EntityObjects
{
    /// <summary>
    /// Info object for table: ExceptionsDictionary 
    /// </summary>
    public class CLS_ExceptionsDictionary_Info
    {
        /// <summary>
        /// Gets or sets column value Id found in table ExceptionsDictionary
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// Gets or sets column value Code found in table ExceptionsDictionary
        /// </summary>
        public string Code { get; set; }

        /// <summary>
        /// Gets or sets column value Name found in table ExceptionsDictionary
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Gets or sets column value Description found in table ExceptionsDictionary
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// Column names found in table ExceptionsDictionary
        /// </summary>
        public class FieldName
        {
            /// <summary>
            /// Gets the name of the column Id found in table ExceptionsDictionary
            /// </summary>
            public const string Id = "num_doc";
            /// <summary>
            /// Gets the name of the column Code found in table ExceptionsDictionary
            /// </summary>
            public const string Code = "Code";
            /// <summary>
            /// Gets the name of the column Name found in table ExceptionsDictionary
            /// </summary>
            public const string Name = "Name";
            /// <summary>
            /// Gets the name of the column Description found in table ExceptionsDictionary
            /// </summary>
            public const string Description = "Description";
        }
    }
}
