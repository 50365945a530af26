/*
 * An update module serialized to XML, with its name, version, process status and update type as
 * attributes and its executables and files as child lists.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

using SATProcessCore.EntityObjects.Enums;

namespace SATProcessCore.EntityObjects.Updater
{
    public class Module
    {
        [XmlAttribute]
        public string Name { get; set; }

        [XmlAttribute]
        public string Version { get; set; }

        [XmlAttribute]
        public ProcessStatus ProcessStatus { get; set; }

        public string UrlZip { get; set; }

        public string FilesPath { get; set; }

        public List<Executable> Executables { get; set; }

        public List<ModuleFile> Files { get; set; }

        [XmlAttribute]
        public UpdateType UpdateType { get; set; }

        /// <summary>
        /// Starts both lists empty, so a new Module never has null Executables or Files.
        /// </summary>
        public Module()
        {
            Executables = new List<Executable>();
            Files = new List<ModuleFile>();
        }
    }
}
