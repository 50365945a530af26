/*
 * Holds one date sub-range of a split request, with its request ids and flags for date validity
 * and for presence in the database and on the server.
 */
using System;

namespace SATProcessCore.EntityObjects
{
    public class CLS_SolicitudesDivididasInfo
    {
        
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        public string IdSolicitud { get; set; }
        public string IdSolicitudUsuario { get; set; }
        public bool FechaValida { get; set; }
        public bool ExisteEnBD { get; set; }
        public bool ExisteEnServer { get; set; }


    }
}
