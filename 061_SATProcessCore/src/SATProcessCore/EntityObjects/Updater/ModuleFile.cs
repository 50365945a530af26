/*
 * A file entry of a module, with its name and version written as XML attributes.
 */
using System;
using System.Xml.Serialization;

namespace SATProcessCore.EntityObjects.Updater
{
    public class ModuleFile
    {
        [XmlAttribute]
        public string Name { get; set; }
        [XmlAttribute]
        public string Version { get; set; }
    }
}
