/*
 * Describes one installation: its license, name, folder path and the list of update modules it
 * holds.
 */
using System.Collections.Generic;

namespace SATProcessCore.EntityObjects.Updater
{
    public class Instance
    {
        public string License { get; set; }
        public string NameInstallation { get; set; }
        public string FolderPathInstallation { get; set; }
        public List<Module> Modules { get; set; }
    }
}
