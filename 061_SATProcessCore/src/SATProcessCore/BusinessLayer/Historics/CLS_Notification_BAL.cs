using System.Collections.Generic;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// SATProcess notifications (NOTIFICACION_HISTORICOS, NOTIFICACION_CANCELADOS,
    /// NOTIFICACION_DOWNLOAD_CENTER_ERROR): sends the notifications configured under a key to their
    /// configured receivers.
    /// </summary>
    public class CLS_Notification_BAL
    {
        public void CheckingSendingNotification(string executionKey)
        {
            new CLS_Notifications_BAL().SendNotification(executionKey, new List<string>(), new List<string>(), true);
        }
    }
}
