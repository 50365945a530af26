/*
 * Holds shared constants: identifiers for the GUI, service and tray programs, and default port
 * numbers, plus static slots where one socket server and one socket client can be kept for the
 * whole program.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;

namespace Global
{
    public static class GeneralProperties
    {
        public const string AuditaNETGUI_ID = "6a55630c-3de8-4c50-a809-068feec20faa";
        public const string AuditaNETService_ID = "73263e90-9c9d-43d3-a2f1-cda33ab3e6e6";
        public const string AuditaNETTray_ID = "ca7835cd-da36-4689-b4f8-a58d486c8563";
        public const int DefaultPort = 3578;

        public const string ServerZeroGUI_ID = "f4511e68-5489-47c4-ba17-c520719d3150";
        public const string ServerZeroService_ID = "73263e90-9c9d-43d3-a2f1-cda33ab3e6e6";
        public const string ServerZeroTray_ID = "6c959444-97b6-4ff5-aed1-c99302e9132e";
        public const int DefaultPortServerZero = 3578;
        public const int DefaultPortAuditaNET = 3600;

        /// <summary>
        /// Both slots start as null and are filled by whatever code assigns them; nothing here
        /// creates them.
        /// </summary>
        public static CLS_SocketServer SocketServer { get; set; }
        public static CLS_SocketClient SocketClient { get; set; }
    }
}
