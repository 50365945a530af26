/*
 * Lets the user schedule an automatic import, either weekly on chosen days at a set time or
 * repeated every N minutes, through the Windows Task Scheduler, and stores the choice through
 * CLS_ConfPaper_BAL. On load the saved configuration fills the controls. Saving rewrites a batch
 * file, registers the task named by NombreTarea under the \Paper folder, saves the settings,
 * writes a log entry and then asks whether to run the task now. The answer is kept in RunNow, and
 * the task actually starts only when the form closes.
 */
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using Microsoft.Win32.TaskScheduler;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Linq;
using System.Windows.Forms;
using static LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora;
using static LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100015 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Set only when the user answers Yes in PreguntaFinal; read by the FormClosing handler to
        /// start the task after the form closes.
        /// </summary>
        private bool RunNow;
        /// <summary>
        /// Fixed when the form is built, from the current directory at that moment; CrearBAT writes
        /// its file to the same location.
        /// </summary>
        private string filePath = System.Environment.CurrentDirectory + "\\PaperAutomatico.BAT";
        /// <summary>
        /// Task name used when registering under the \Paper folder and when searching for the task
        /// to run it.
        /// </summary>
        private string NombreTarea = "Automatico";
        /// <summary>
        /// Holds the configuration read on load and is reused on save, so a record that was loaded
        /// is updated rather than replaced by a new object.
        /// </summary>
        private CLS_ConfPaper_Info generalConfig;
        /// <summary>
        /// When false, PreguntaFinal closes the form without asking to run the task.
        /// </summary>
        private bool PregFinal = true;


        public xANP100015()
        {
            InitializeComponent();
        }

        private void xANP100015_Load(object sender, EventArgs e)
        {
            LoadConfiguration();
        }

        private void TodoscheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // Copies the state of the "all days" box onto the seven day boxes, whether it becomes
            // checked or unchecked.
            if (TodoscheckEdit.Checked)
            {
                LunesCheckEdit.Checked = true;
                MartesCheckEdit.Checked = true;
                MiercolesCheckEdit.Checked = true;
                JuevesCheckEdit.Checked = true;
                ViernesCheckEdit.Checked = true;
                SabadoCheckEdit.Checked = true;
                DomingoCheckEdit.Checked = true;
            }
            else
            {
                LunesCheckEdit.Checked = false;
                MartesCheckEdit.Checked = false;
                MiercolesCheckEdit.Checked = false;
                JuevesCheckEdit.Checked = false;
                ViernesCheckEdit.Checked = false;
                SabadoCheckEdit.Checked = false;
                DomingoCheckEdit.Checked = false;
            }
        }

        private void GuardarBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            // Read before anything else so the branch below can tell whether any day is selected.
            DaysOfTheWeek daystask = GetTaskDays();
            if (System.IO.File.Exists(filePath))
            {
                System.IO.File.Delete(filePath);
            }

            // The batch file is recreated on every save, even when the else branch below then
            // saves nothing.
            CrearBAT();

            try
            {

                // A weekly task is registered only when at least one day is checked and no
                // interval is set; any interval above zero takes precedence over the day choice.
                if (daystask != 0 && speIntervalTask.Value <= 0)
                {
                    SetTask(filePath, Convert.ToDateTime(HoraTimeEdit.EditValue), daystask, true);

                    var ConfAut = new CLS_ConfPaper_BAL();
                    // With no stored configuration from LoadConfiguration, a fresh object is
                    // created and saved.
                    if (generalConfig == null)
                        generalConfig = new CLS_ConfPaper_Info();

                    generalConfig.TodoslosDias = TodoscheckEdit.Checked;
                    generalConfig.Lunes = LunesCheckEdit.Checked;
                    generalConfig.Martes = MartesCheckEdit.Checked;
                    generalConfig.Miercoles = MiercolesCheckEdit.Checked;
                    generalConfig.Jueves = JuevesCheckEdit.Checked;
                    generalConfig.Viernes = ViernesCheckEdit.Checked;
                    generalConfig.Sabado = SabadoCheckEdit.Checked;
                    generalConfig.Domingo = DomingoCheckEdit.Checked;
                    generalConfig.HoraProgramada = Convert.ToDateTime(HoraTimeEdit.EditValue.ToString());
                    generalConfig.IntervalTask = Convert.ToInt32(speIntervalTask.Value);
                    ConfAut.Save(generalConfig);
                    new CLS_Bitacora().PushBitacora(gUsuario.ID, eType.Modificar, string.Format("Usuario: {0} modificó la configuración General Paper.", gUsuario.Iniciales));
                }
                else if (speIntervalTask.Value > 0)
                {
                    // The interval comes from the spin editor, which the designer limits to whole
                    // numbers up to 720 minutes.
                    SetIntervalTask(filePath, Convert.ToInt32(speIntervalTask.Value));
                    var ConfAut = new CLS_ConfPaper_BAL();
                    if (generalConfig == null)
                        generalConfig = new CLS_ConfPaper_Info();

                    generalConfig.TodoslosDias = TodoscheckEdit.Checked;
                    generalConfig.Lunes = LunesCheckEdit.Checked;
                    generalConfig.Martes = MartesCheckEdit.Checked;
                    generalConfig.Miercoles = MiercolesCheckEdit.Checked;
                    generalConfig.Jueves = JuevesCheckEdit.Checked;
                    generalConfig.Viernes = ViernesCheckEdit.Checked;
                    generalConfig.Sabado = SabadoCheckEdit.Checked;
                    generalConfig.Domingo = DomingoCheckEdit.Checked;
                    generalConfig.HoraProgramada = Convert.ToDateTime(HoraTimeEdit.EditValue.ToString());
                    generalConfig.IntervalTask = Convert.ToInt32(speIntervalTask.Value);
                    ConfAut.Save(generalConfig);
                    new CLS_Bitacora().PushBitacora(gUsuario.ID, eType.Modificar, string.Format("Usuario: {0} modificó la configuración General Paper.", gUsuario.Iniciales));
                }
                else
                {
                    // No day and no interval: nothing is registered or saved, and PreguntaFinal
                    // then only closes the form.
                    PregFinal = false;
                }

                this.PreguntaFinal();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, "An error occured " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void speIntervalTask_EditValueChanged(object sender, EventArgs e)
        {
            if (speIntervalTask.Value > 0)
            {
                groupControl1.Enabled = false;
                TodoscheckEdit.Checked = true;
                LunesCheckEdit.Checked = true;
                MartesCheckEdit.Checked = true;
                MiercolesCheckEdit.Checked = true;
                JuevesCheckEdit.Checked = true;
                ViernesCheckEdit.Checked = true;
                SabadoCheckEdit.Checked = true;
                DomingoCheckEdit.Checked = true;
            }
            else
            {
                groupControl1.Enabled = true;
                TodoscheckEdit.Checked = false;
                LunesCheckEdit.Checked = false;
                MartesCheckEdit.Checked = false;
                MiercolesCheckEdit.Checked = false;
                JuevesCheckEdit.Checked = false;
                ViernesCheckEdit.Checked = false;
                SabadoCheckEdit.Checked = false;
                DomingoCheckEdit.Checked = false;
            }
        }

        private void xANP100015_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The task is started only here, after the user agreed in PreguntaFinal, because
            // PreguntaFinal calls Close.
            if (RunNow)
            {
                RunTask();
            }
        }
        //--Metodos
        private DaysOfTheWeek GetTaskDays()
        {
            // AllDays masked with its own complement gives an empty set, and each checked box ORs
            // in its flag. For example, with Monday and Friday checked the result is
            // Monday|Friday, and with none checked it is zero, which the save handler reads as no
            // days.
            DaysOfTheWeek DaysTask = DaysOfTheWeek.AllDays;
            DaysTask = DaysTask & ~DaysOfTheWeek.AllDays;

            if (this.LunesCheckEdit.Checked)
            {
                DaysTask = (DaysTask) |= DaysOfTheWeek.Monday;
            }
            if (this.MartesCheckEdit.Checked)
            {
                DaysTask = (DaysTask) |= DaysOfTheWeek.Tuesday;
            }
            if (this.MiercolesCheckEdit.Checked)
            {
                DaysTask = (DaysTask) |= DaysOfTheWeek.Wednesday;
            }
            if (this.JuevesCheckEdit.Checked)
            {
                DaysTask = (DaysTask) |= DaysOfTheWeek.Thursday;
            }
            if (this.ViernesCheckEdit.Checked)
            {
                DaysTask = (DaysTask) |= DaysOfTheWeek.Friday;
            }
            if (this.SabadoCheckEdit.Checked)
            {
                DaysTask = (DaysTask) |= DaysOfTheWeek.Saturday;
            }
            if (this.DomingoCheckEdit.Checked)
            {
                DaysTask = (DaysTask) |= DaysOfTheWeek.Sunday;
            }

            return DaysTask;
        }
        private void SetTask(string DirectorioPath, DateTime FechaInicio, DaysOfTheWeek daysOfWeek, bool enabled)
        {
            // Builds a weekly trigger that repeats every week on the given days, starting from the
            // given date and time.
            using (TaskService ts = new TaskService())
            {
            TaskDefinition td = ts.NewTask();
            TriggerCollection triggers = td.Triggers;

            //Configuracion de Diaria Semanal
            WeeklyTrigger weeklyTrigger = new WeeklyTrigger();

            weeklyTrigger.StartBoundary = FechaInicio;
            weeklyTrigger.WeeksInterval = 1;

            //Days of week
            weeklyTrigger.DaysOfWeek = daysOfWeek;

            weeklyTrigger.Enabled = enabled;
            triggers.Add(weeklyTrigger);
            // The default action runs the executing assembly; it is replaced by the batch file
            // whenever that path is non-empty and the file exists.
            ExecAction ea = new ExecAction(
                           System.Reflection.Assembly.GetExecutingAssembly().Location,
                           null, null);

            if (DirectorioPath != string.Empty && System.IO.File.Exists(DirectorioPath))
            {
                ea = new ExecAction(DirectorioPath);
            }

            td.Actions.Add(ea);
            // Marks the task as hidden in the Task Scheduler interface.
            td.Settings.Hidden = true;

            // Register the main task definition.
            ts.RootFolder.RegisterTaskDefinition(@"\Paper" + "\\" + NombreTarea, td);
            }
        }

        private void SetIntervalTask(string filePath, int SelectedInterval)
        {
            // Zero also passes this check; the save handler only calls it with a positive value.
            if (SelectedInterval >= 0)
            {
                using (TaskService tService = new TaskService())
                {
                    TimeTrigger tTime = new TimeTrigger();

                    // The trigger repeats every SelectedInterval minutes. For example, 30 gives a
                    // 30-minute repetition.
                    tTime.Repetition.Interval = TimeSpan.FromMinutes(SelectedInterval);

                    ExecAction eAction = new ExecAction();

                    // The action path is set only if the batch file exists; otherwise the action
                    // is added with no path.
                    if (filePath != string.Empty && System.IO.File.Exists(filePath))
                    {
                        eAction.Path = filePath;
                    }
                    // The task is registered with an interactive logon token, so it runs in the
                    // session of a logged-on user.
                    tService.AddTask(@"\Paper" + "\\" + NombreTarea, tTime, eAction, null, null, TaskLogonType.InteractiveToken);
                }
            }
        }

        private void RunTask()
        {
            using (TaskService ts = new TaskService())
            {
                // Searches all folders, including \Paper, for a task with this name; it is run
                // only if one is found.
                var t = ts.FindTask(NombreTarea, true);
                if (t != null)
                    t.Run();
            }
        }

        private void DeleteTask()
        {
            // Looks up the name in the root folder only, comparing without regard to case, and
            // deletes it only if it is found.
            TaskService ts = new TaskService();
            Task tasklog = ts.RootFolder.GetTasks(null).Where(a => a.Name.ToLower() == this.NombreTarea.ToLower()).FirstOrDefault();

            if (tasklog != null)
            {
                ts.RootFolder.DeleteTask(this.NombreTarea);
            }
        }

        private void CrearBAT()
        {
            string carpetaActual = System.Environment.CurrentDirectory;
            System.IO.StreamWriter File = System.IO.File.CreateText(System.Environment.CurrentDirectory + "\\PaperAutomatico.BAT");

            // Moves to the drive root, then changes into the folder where the file is created. The
            // third line writes the first two characters of that folder, such as "C:", which
            // switches to its drive.
            File.WriteLine("CD \\");
            File.WriteLine("CD " + carpetaActual);//Carpeta donde se creo el BAT
            File.WriteLine(carpetaActual.Substring(0, 2).ToString());
            // Starts the application twice with the stored login and password, once with CANBK and
            // once with CANBJ, each followed by 1. Both values go through QuoteBatchArgument.
            File.WriteLine("start \"\" \"" + Application.StartupPath + "\\AuditaNET.exe\" " + QuoteBatchArgument(gUsuario.Login) + " " + QuoteBatchArgument(gUsuario.Password) + " CANBK 1");
            File.WriteLine("start \"\" \"" + Application.StartupPath + "\\AuditaNET.exe\" " + QuoteBatchArgument(gUsuario.Login) + " " + QuoteBatchArgument(gUsuario.Password) + " CANBJ 1");
            File.Flush();
            File.Close();
        }

        private static string QuoteBatchArgument(string value)
        {
            // Null becomes an empty quoted argument. Each % is doubled so cmd does not expand it,
            // and each double quote is doubled. For example, ab%c"d becomes "ab%%c""d".
            return "\"" + (value ?? string.Empty).Replace("%", "%%").Replace("\"", "\"\"") + "\"";
        }

        private void LoadConfiguration()
        {
            CLS_ConfPaper_BAL bal = new CLS_ConfPaper_BAL();
            generalConfig = bal.GetGeneralConfigInfo();
            if (generalConfig != null)
            {
                // The all-days box is set first because its handler overwrites every day box; the
                // individual values assigned next then take effect.
                TodoscheckEdit.Checked = generalConfig.TodoslosDias;
                LunesCheckEdit.Checked = generalConfig.Lunes;
                MartesCheckEdit.Checked = generalConfig.Martes;
                MiercolesCheckEdit.Checked = generalConfig.Miercoles;
                JuevesCheckEdit.Checked = generalConfig.Jueves;
                ViernesCheckEdit.Checked = generalConfig.Viernes;
                SabadoCheckEdit.Checked = generalConfig.Sabado;
                DomingoCheckEdit.Checked = generalConfig.Domingo;
                this.HoraTimeEdit.EditValue = generalConfig.HoraProgramada;

                // Setting the spin value fires its EditValueChanged handler, which checks all days
                // and overrides the day values just loaded. With an interval of zero the value is
                // not set, so the loaded days stay as they are.
                if (generalConfig.IntervalTask > 0)
                {
                    groupControl1.Enabled = false;
                    this.speIntervalTask.Value = Convert.ToInt32(generalConfig.IntervalTask);

                }
            }
        }

        private void PreguntaFinal()
        {
            string proxima = string.Empty;

            if (PregFinal)
            {
                // Shows the next run as the chosen time plus the interval. For example, 08:00 with
                // 30 minutes is shown as 08:30.
                if (this.speIntervalTask.Value > 0)
                {
                    int interval = Convert.ToInt32(this.speIntervalTask.Value);
                    DateTime tiempo = Convert.ToDateTime(this.HoraTimeEdit.Text);
                    DateTime hora = new DateTime(Convert.ToInt32(tiempo.Year), Convert.ToInt32(tiempo.Month), Convert.ToInt32(tiempo.Day), Convert.ToInt32(tiempo.Hour), Convert.ToInt32(tiempo.Minute), Convert.ToInt32(tiempo.Second));
                    proxima = "\r\nHora próxima ejecución: " + hora.AddMinutes(interval).ToShortTimeString();
                }

                if (MessageBox.Show(string.Format("¿Desea ejecutar el proceso ahora? {0}", proxima), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                {
                    RunNow = true;
                }
            }
            // Closing here raises FormClosing, where RunNow decides whether the task is started.
            Close();

        }
    }
}
