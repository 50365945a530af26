using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.Enums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// History of the status changes of the SAT requests (book controlsolicitud): one row per
    /// action taken on a request.
    /// </summary>
    public class CLS_controlsolicitudBAL
    {
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_controlsolicitudDAL ControlSolicitudDAL;

        public string ConnectionString { get { return ControlSolicitudDAL.ConnectionString; } set { ControlSolicitudDAL.ConnectionString = value; } }

        public CLS_controlsolicitudBAL(string ConnectionString = "")
        {
            ControlSolicitudDAL = new CLS_controlsolicitudDAL(ConnectionString);
        }

        /// <summary>
        /// Row for an action taken on a request: from status estatusA to estatusN, with the
        /// request's last SAT code. With countAttempt, Intentos is the number of earlier rows in
        /// estatusA plus one; otherwise 1.
        /// </summary>
        public CLS_controlsolicitudInfo BuildControlSolicitud(CLS_SolicitudInfo solicitud, SolicitudSAT.Status estatusA, SolicitudSAT.Status estatusN, Acciones accion, string mensaje, bool countAttempt)
        {
            return new CLS_controlsolicitudInfo()
            {
                Idsolicitud = solicitud.IdSolicitud,
                IdSolicitudUsuario = solicitud.IdSolicitudUsuario,
                Accion = accion,
                EstatusA = estatusA,
                EstatusN = estatusN,
                Fecha = DateTime.Now,
                Resultado = estatusN.ToString(),
                Codigo = solicitud.CodEstatus,
                Mensaje = mensaje ?? string.Empty,
                EnCola = 0,
                Intentos = countAttempt ? GetCantidadDeIntentos(solicitud.IdSolicitudUsuario, solicitud.IdSolicitud, estatusA) + 1 : 1
            };
        }

        /// <summary>
        /// Id 0 inserts; any other Id updates. Returns the stored row's Id.
        /// </summary>
        public int Save(CLS_controlsolicitudInfo controlsolicitud)
        {
            if (controlsolicitud == null)
                throw new ArgumentNullException(nameof(controlsolicitud));
            if (controlsolicitud.Id == 0)
                return controlsolicitud.Id = ControlSolicitudDAL.Insert(controlsolicitud);
            ControlSolicitudDAL.Update(controlsolicitud);
            return controlsolicitud.Id;
        }

        public int GetCantidadDeIntentos(string idSolicitudUsuario, string idSolicitud, SolicitudSAT.Status estatus)
        {
            return ControlSolicitudDAL.GetCantidadIntentos(idSolicitudUsuario, idSolicitud, estatus);
        }

        public CLS_controlsolicitudInfo GetLastControlSolicitudInfo(string idSolicitudUsuario, string idSolicitudSAT)
        {
            return ControlSolicitudDAL.GetLastControlSolicitud(idSolicitudUsuario, idSolicitudSAT);
        }

        public System.Data.DataTable GetHistoryControlByIdSolicitud(string idSolicitud)
        {
            return ControlSolicitudDAL.GetHistoryControlByIdSolicitud(idSolicitud);
        }

        public List<CLS_controlsolicitudInfo> GetAllByIdSolicitud(string idSolicitud)
        {
            return ControlSolicitudDAL.GetAllByIdSolicitud(idSolicitud);
        }

        public int EliminarRegistro(string idSolicitud)
        {
            return ControlSolicitudDAL.EliminarRegistro(idSolicitud);
        }

        public int DeleteRegistersByUserRequestID(string UserRequestID)
        {
            return ControlSolicitudDAL.DeleteRegistersByUserRequestID(UserRequestID);
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, CLS_controlsolicitudDAL.BookName, TemplateVersion,
                "idsolicitud,TEXTO,100", "idSolicitudUsuario,TEXTO,100", "accion,NUMERO,0", "estatusA,NUMERO,0", "estatusN,NUMERO,0", "Fecha,FECHA,0",
                "resultado,TEXTO,100", "intentos,NUMERO,0", "encola,NUMERO,0", "codigo,TEXTO,50", "mensaje,TEXTO,4000");
        }
    }
}
