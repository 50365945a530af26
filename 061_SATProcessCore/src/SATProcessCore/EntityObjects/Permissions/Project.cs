/*
 * A project's id, name and key, three connection strings, and three lowercase flags named fiel,
 * ciec and path; under XML serialization the elements take these names as written.
 */
using SATProcessCore.EntityObjects.Management;
using System.Xml.Serialization;

namespace SATProcessCore.EntityObjects.Permissions
{
    public class Project
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public string Key { get; set; }
        public string EbookConnectionString { get; set; }
        public string EstuderConnectionString { get; set; }
        public string PasswordConnectionString { get; set; }
        public bool fiel { get; set; }
        public bool ciec { get; set; }
        public bool path { get; set; }
    }
}
