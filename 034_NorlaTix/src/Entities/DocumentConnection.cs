/*
 * Holds one resolved storage configuration. Type defaults to LEGACY, the enum's zero value, when
 * the settings row leaves it unset.
 */
using System;

namespace NorlaTix.Entities
{
    internal class DocumentConnection
    {
        public ConnectionType Type { get; set; }
        public string ConnectionString { get; set; }
        public string Container { get; set; }
        public string LogTableName { get; set; }

        public enum ConnectionType
        {
            LEGACY,
            DATABASE,
            AZUREBLOB
        }
    }
}
