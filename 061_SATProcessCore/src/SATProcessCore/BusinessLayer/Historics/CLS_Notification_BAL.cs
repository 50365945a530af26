using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// SATProcess notifications (NOTIFICACION_HISTORICOS, NOTIFICACION_CANCELADOS,
    /// NOTIFICACION_DOWNLOAD_CENTER_ERROR): sends the notifications configured under a key to their
    /// configured receivers.
    /// </summary>
    public class CLS_Notification_BAL
    {
        /// <summary>The processes whose runs store a result the service notifies about.</summary>
        private static readonly string[] DefaultProcesses =
        {
            "SATPROCESS_RESOURCES_VERIFICATION", "DOWNLOAD_CENTER", "DOWNLOAD_CENTER_RESCHEDULING",
            "DOWNLOAD_CENTER_RESCHEDULING_CORRECT", "DOWNLOAD_CENTER_RESCHEDULING_ERROR",
            "DOWNLOAD_CENTER_RESCHEDULING_ERROR_DET", "DOWNLOAD_CENTER_RESCHEDULING_NOT_EXECUTED"
        };

        public void CheckingSendingNotification(string executionKey)
        {
            new CLS_Notifications_BAL().SendNotification(executionKey, new List<string>(), new List<string>(), true);
        }

        /// <summary>
        /// Creates, for each process of the service that has none, a notification under the
        /// process's code with an e-mail template of the same name (the run's description as the
        /// subject, its first two values as the body), sent over SMTP.
        /// </summary>
        public void VerifyDefaultNotifications()
        {
            CLS_Notificacion_BAL notificationBAL = new CLS_Notificacion_BAL();
            CLS_EmailTemplate templateBAL = new CLS_EmailTemplate();
            foreach (string process in DefaultProcesses)
            {
                if (notificationBAL.GetEntityObject(process) != null) continue;
                if (templateBAL.GetEmailTemplate(process) == null)
                {
                    templateBAL.Save(new CLS_EmailTemplateInfo
                    {
                        Name = process,
                        DisplayName = "SATProcess",
                        Subject = "[DESCRIPTION]",
                        Body = "<html><body><p>[DATA0]</p><p>[DATA1]</p></body></html>"
                    });
                }
                notificationBAL.Save(new CLS_Notificacion_Info
                {
                    NotificationCode = process,
                    ProcessCode = process,
                    EmailTemplateName = process,
                    SendingMethod = CLS_Notificacion_Info.eSendingMethod.SMTP
                });
            }
        }
    }
}
