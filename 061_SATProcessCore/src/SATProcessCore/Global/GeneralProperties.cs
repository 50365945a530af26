/*
 * Process-wide values shared through static members. They hold the socket server and client
 * instances, which stay null until some code assigns them, plus default TCP ports and fixed
 * application id GUIDs for the GUI, service and tray processes of two related program families.
 * Default notification sender and group names complete the set.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;

namespace SATProcessCore.Global
{
    public static class GeneralProperties
    {
        public static CLS_SocketServer SocketServer { get; set; } = null;
        public static CLS_SocketClient SocketClient { get; set; } = null;
        /// <summary>
        /// Unlike the other ports, this is a mutable static field and can be changed at run time.
        /// The const members are copied into callers when those are compiled.
        /// </summary>
        public static int DefaultPortAuditaNET = 3600;
        public const string AuditaNETGUI_ID = "6a55630c-3de8-4c50-a809-068feec20faa";//Windows GUI
        public const string AuditaNETService_ID = "73263e90-9c9d-43d3-a2f1-cda33ab3e6e6";//Windows Service
        public const string AuditaNETTray_ID = "ca7835cd-da36-4689-b4f8-a58d486c8563";//Windows Tray Process
        public const int DefaultPort = 3578;
        public const string ServerZeroGUI_ID = "f4511e68-5489-47c4-ba17-c520719d3150";//Windows GUI
        public const string ServerZeroService_ID = "73263e90-9c9d-43d3-a2f1-cda33ab3e6e6";//Windows Service
        public const string ServerZeroTray_ID = "6c959444-97b6-4ff5-aed1-c99302e9132e";//Windows Tray Process
        public const int DefaultPortServerZero = 3578;
        /// <summary>
        /// Default sender address for notifications. The three group names below share a base name,
        /// with suffixes for historicals and for the download center.
        /// </summary>
        public const string DefaultNotificationSender = "notificaciones@sender.example";
        public const string DefaultNotificationGroup = "Notificaciones";
        public const string DefaultNotificationGroupHistoricals = "Notificaciones_Históricos";
        public const string DefaultNotificationGroupDownloadCenter = "Notificaciones_Centro_Descargas";  
    }
}
