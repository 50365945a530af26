/*
 * User login details plus the projects that user may open; the constructor starts the strings
 * empty and the list new, so none of them start null.
 */
using SATProcessCore.EntityObjects.Management;
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace SATProcessCore.EntityObjects.Permissions
{
    public class ProjectPermission
    {
        public string UserInitials { get; set; }
        public string UserLogin { get; set; }
        public string UserPassword { get; set; }
        public List<Project> Projects { get; set; }

        /// <summary>
        /// XmlSerializer skips ProjectConfig, so it is not written out or read back with the rest.
        /// </summary>
        [XmlIgnore]
        public ProjectConfig ProjectConfig { get; set; }

        public ProjectPermission ()
        {
            UserInitials = String.Empty;
            UserLogin = String.Empty;
            UserPassword = String.Empty;
            Projects = new List<Project>();
        }
    }
}
