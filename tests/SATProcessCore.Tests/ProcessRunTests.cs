using System;
using System.Collections.Generic;
using System.IO;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using SATProcessCore.BusinessLayer;
using SATProcessCore.BusinessLayer.Historics;
using SATProcessCore.EntityObjects;
using SATProcessCore.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using Xunit;

namespace SATProcessCore.Tests
{
    /// <summary>
    /// The runs the service reports (resource check, download center): StartProcess registers the
    /// run, EndProcess stores its result, closes it and sends the notifications configured for it.
    /// </summary>
    public class ProcessRunTests : IClassFixture<Project>
    {
        private readonly Project _project;

        public ProcessRunTests(Project project)
        {
            _project = project;
            _project.Reset();
            GLOBAL.CONFIG = new CLS_Config99("Lorvavex", _project.Folder);
            GLOBAL.CONFIG.Read();
        }

        [Fact]
        public void EndedRun_KeepsItsResultAndIsClosedAsNotified()
        {
            var notifications = new CLS_Notifications_BAL();
            CLS_StartProcess_Info start = notifications.StartProcess();
            var result = new CLS_ResultadoProceso_Info("DOWNLOAD_CENTER") { Description = "Centro de descargas", Data0 = "3 documentos", SuccessExecution = true };

            notifications.EndProcess(start, result);

            var stored = new CLS_ResultadoProceso_BAL().GetProcessResult(start.ExecutionKey);
            Assert.Equal("Centro de descargas", stored.Rows[0]["Description"]);
            Assert.Equal("3 documentos", stored.Rows[0]["Data0"]);
            CLS_ControlProceso_Info control = new CLS_ControlProceso_BAL().GetEntityObject(start.ExecutionKey);
            Assert.True(control.Finished);
            Assert.True(control.NotificationSent);
        }

        [Fact]
        public void DefaultNotifications_AreCreatedOnce()
        {
            new CLS_Notification_BAL().VerifyDefaultNotifications();
            new CLS_Notification_BAL().VerifyDefaultNotifications();

            Assert.Equal(7, Convert.ToInt32(ProjectDb.Run(_project.System, "SELECT COUNT(*) FROM Notificaciones")));
            Assert.Equal("SATPROCESS_RESOURCES_VERIFICATION", new CLS_Notificacion_BAL().GetEntityObject("SATPROCESS_RESOURCES_VERIFICATION").EmailTemplateName);
        }

        [Fact]
        public void TaskLog_WithAMultiLineError_ReadsBackAsOneRun()
        {
            var log = new CLS_Bitacora_BAL { pathService = Path.Combine(_project.Folder, "BITACORA") };
            log.GetBitacora(DateTime.Today);
            CLS_Bitacora_BAL.Save(new CLS_Bitacora_Info { GroupName = "Encabezado", ExecutionKey = "run-1", ExecutionDate = DateTime.Now, IdProject = 1, Message = "Error:\nTimeout | sin respuesta" });

            var runs = log.GetBitacora(DateTime.Today);

            Assert.Single(runs);
            Assert.Equal("run-1", runs[0].ExecutionKey);
        }

        [Fact]
        public void MetadataRun_ResumesWithItsSavedFlags_WhenTheLastLineWasCutShort()
        {
            var request = new CLS_SolicitudInfo { IdSolicitud = "SAT-1", IdSolicitudUsuario = Guid.NewGuid().ToString("N") };
            var status = new MetadataStatus();
            status.WriteStatus(request, new MetadataStatus("SAT-1", 10, true, true, true, false, false, true));
            string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Metadata", "Requests", "MetadataStatus-" + request.IdSolicitudUsuario + ".txt");
            // The service stopped in the middle of the next append.
            File.AppendAllText(file, "|SAT-2|10|Tr");

            var resumed = new CLS_SolicitudInfo { IdSolicitud = "SAT-1" };
            status.RestoreStatus(request.IdSolicitudUsuario, new List<CLS_SolicitudInfo> { resumed });
            File.Delete(file);

            Assert.True(resumed.Downloaded);
        }
    }
}
