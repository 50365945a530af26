using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global;
#if SATPROCESSCORE
using SATProcessCore.Global;
#endif
using static LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class CLS_Tray_BAL
    {
        #region Métodos



        /// <summary>
        /// Returns the first AuditaNETTray process of any user, or null when none runs.
        /// </summary>
        private static Process GetTrayProcess()
        {
            try
            {
                Process[] Processes = Process.GetProcessesByName("AuditaNETTray");
                if (Processes.Length > 0)
                {
                    return Processes[0];
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("GetTrayProcess: "+ex.Message);
            }
        }

        /// <summary>
        /// Makes sure the tray runs: creates its scheduled task if missing, then runs it until the
        /// process appears.
        /// </summary>
        public static void VerifyTray()
        {
            var Process = GetTrayProcess();
            if (Process == null)
            {
                /*Si no está abierto, se obtiene la ruta y el archivo del ejecutable de la bandeja de acuse*/
                var ExecutablePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditaNETTray.exe");
                // Checked first, so a missing executable fails before any task is created.
                if (!File.Exists(ExecutablePath))
                {
                    throw new Exception($"No se encontró la aplicación \"{ExecutablePath}\".");
                }

                var TaskExist = false;

                if (CLS_WinTaskScheduler_BAL.AuditaNetTrayTaskExist())
                {
                    TaskExist = true;
                }
                else
                {
                    CLS_WinTaskScheduler_BAL.CreateAuditaNetTrayTask(ExecutablePath, string.Empty, gUsuario.Iniciales);
                    
                    // Checked again because creating the task may fail without throwing.
                    if (CLS_WinTaskScheduler_BAL.AuditaNetTrayTaskExist())
                    {
                        TaskExist = true;
                    }
                }

                if (TaskExist)
                {
                    Funciones.EventLogWriteEntry("Abrir bandeja de AuditaNet", EventLogEntryType.Information, 1001);
                }
                else
                {
                    throw new Exception($"No fue posible crear la tarea de windows \"AuditaNetTray\".");
                }

                // 1000 seconds is about 16.7 minutes of retries before giving up.
                var DtEnd = DateTime.Now.AddSeconds(1000);

                while (true)
                {
                    if(GetTrayProcess() != null)
                    {
                        break;
                    }

                    // The task is run again every 500 ms until the process shows up or the time
                    // runs out.
                    ExecuteAuditaNETTRAY();

                    if (DateTime.Now > DtEnd)
                    {
                        throw new Exception("La bandeja de AuditaNet tardó mucho en abrir.");
                    }

                    Thread.Sleep(500);

                }
            }
            else
            {
                var UserName = Funciones.GetProcessUserName(Process.Id);

                // Kill is only reached for a process that has already exited.
                if (Process.HasExited)
                {
                    Process.Kill();
                }
                
            }
        }
        /// <summary>
        /// Este método se agregó debido a que esta DLL no puede mandar a volver a correr la tarea de windows de la bandeja.
        /// La DLL no puede ejecutar la tarea de windows debido a que la tarea de windows está alojada en la bandeja de AcseNet que está
        /// en su usuario de windows correspondiente, en caso de que sea en el mismo esta DLL no genera problemas. (Esta DLL no soporta estar en dos
        /// usuarios windows diferentes por su información en su ubicación "Appdata")
        /// </summary>
        public static void ExecuteAuditaNETTRAY()
        {
            CLS_WinTaskScheduler_BAL.RunAuditaNetTrayTask();
        }

        #endregion
    }
}
