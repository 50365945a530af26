using System;
using System.Collections.Generic;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessWinForm.Forms.Asistente;
using SATProcessWinForm.Forms.DownloadCenter;
using SATProcessWinForm.Forms.Volumenes;

namespace SATProcessWinForm.Classes
{
    /// <summary>
    /// Entry of SATProcessWinForm.dll for the menu options "SATProcessWinForm.dll &amp;USR &amp;PASS
    /// &lt;code&gt;" written by ChkSATProcess: the host calls ExecuteOption(id, "user password code
    /// [parameters]", program folder), which signs the user in (Lorvavex configuration of the
    /// folder) and opens the form of the code.
    /// </summary>
    public class CLS_Execute
    {
        public string OptionKey { get; set; }

        public List<string> ParameterList { get; set; }

        private string ErrorMessage = string.Empty;

        /// <summary>
        /// Reads the configuration when none is loaded, checks the connection and the user
        /// ([0] login, [1] password) and takes the option ([2]) and its parameters ([3..]).
        /// Returns an empty text on success, else the message.
        /// </summary>
        public string Login(string[] Parameters, string Path)
        {
            try
            {
                if (GLOBAL.CONFIG == null || string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
                {
                    GLOBAL.CONFIG = new CLS_Config99("Lorvavex", Path);
                    GLOBAL.CONFIG.Read();
                    GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
                    GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
                    GLOBAL.CONFIG.CLAVE_SISTEMA = SATProcessCore.Properties.Resources.ProgramName;
                }

                if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
                    return string.Format("No fue posible conectarse con los datos de conexion: {0}", GLOBAL.CONFIG.ProjectName);

                if (Parameters.Length > 1)
                {
                    if (CLS_USUARIO.ExistUsuario_(Parameters[0], Parameters[1]))
                        GLOBAL.gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(Parameters[0]);
                    else
                        return "El usuario especificado no existe, favor de verificar los datos.";
                }
                else
                    return "No se establecieron los datos de usuario";

                if (Parameters.Length > 2)
                {
                    OptionKey = Parameters[2];
                    if (Parameters.Length > 3)
                    {
                        ParameterList = new List<string>();
                        for (int i = 3; i < Parameters.Length; i++)
                            ParameterList.Add(Parameters[i]);
                    }
                }
                else
                    return "No se ha especificado la opción a ejecutar";

                return string.Empty;
            }
            catch (Exception e)
            {
                return e.Message;
            }
        }

        /// <summary>
        /// Opens the form of the option: INSTALL configuration wizard, ANSJ invoicing volume,
        /// ANSH download center (new download), ANSI download monitor. Returns 1 when the form was
        /// shown and closed, 0 when the sign-in or the option failed.
        /// </summary>
        public object ExecuteOption(string Id, string args, string path)
        {
            try
            {
                string message = Login(args.Split(' '), path);
                if (!string.IsNullOrEmpty(message))
                    throw new Exception(message);

                switch (OptionKey)
                {
                    case "INSTALL":
                        using (var form = new xSPC500012())
                            form.ShowDialog();
                        break;
                    case "ANSJ":
                        using (var form = new xSPC900010())
                            form.ShowDialog();
                        break;
                    case "ANSH":
                        using (var form = new xSPP120010())
                            form.ShowDialog();
                        break;
                    case "ANSI":
                        using (var form = new xSPP130010())
                            form.ShowDialog();
                        break;
                    default:
                        throw new Exception(string.Format("La opción especificada [{0}] no existe", OptionKey));
                }
                return 1;
            }
            catch (Exception ex)
            {
                ErrorMessage = ex.Message;
                return 0;
            }
        }
    }
}
