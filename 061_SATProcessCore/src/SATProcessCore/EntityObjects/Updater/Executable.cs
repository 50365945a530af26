/*
 * An executable entry whose Name and ExecutableType serialize as XML attributes rather than as
 * child elements.
 */
using SATProcessCore.EntityObjects.Enums;
using System.Xml.Serialization;

namespace SATProcessCore.EntityObjects.Updater
{
    public class Executable
    {
        [XmlAttribute]
        public string Name { get; set; }

        [XmlAttribute]
        public ExecutableType ExecutableType { get; set; }
    }
}
