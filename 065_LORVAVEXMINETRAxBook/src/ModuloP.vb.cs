/*
 * Holds a shared configuration object in a static field and loads embedded resources by name.
 * GetResourceStream prefixes the given name with the executing assembly's name and a dot, so
 * "Logo.png" becomes "AssemblyName.Logo.png".
 */
using System;
using System.IO;
using System.Windows.Forms;
using LORVAVEX.EVRERA.BusinessLayer;
using Microsoft.VisualBasic.CompilerServices;


namespace LORVAVEX.MINETRA.xBook
{
    [Microsoft.VisualBasic.CompilerServices.StandardModule]
    public sealed class Mod_Global
    {
        public static CLS_Config99 gConfig;

        public static Stream GetResourceStream(string ResourceName)
        {
            Stream result = null;
            try
            {
                string name = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name;
                result = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(string.Format("{0}.{1}", name
                    , ResourceName));
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                // After the message box the error is cleared and null is returned, so callers see
                // a failure, like a missing resource, only as a null stream.
                MessageBox.Show(string.Format("Error al LLAMAR RECURSOS {0}", ex.Message));
                ProjectData.ClearProjectError();
            }
            return result;
        }
    }
}
