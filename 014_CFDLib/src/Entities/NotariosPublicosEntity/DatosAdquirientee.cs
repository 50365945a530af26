/*
 * Groups the acquirer side of a record: the CoproSocConyugalE string, one DatosUnAdquiriente and a
 * list of DatosAdquirientesCopSC. Each is stored and returned by reference through plain
 * accessors.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.NotariosPublicosEntity
{
    public class DatosAdquirientee
    {
        string copSocConyugalE;

        DatosUnAdquiriente datosUnAdquiriente;

        List<DatosAdquirientesCopSC> datosAdquirientesCopSC;

        public string CoproSocConyugalE { get => copSocConyugalE; set => copSocConyugalE = value; }
        public DatosUnAdquiriente DatosUnAdquiriente { get => datosUnAdquiriente; set => datosUnAdquiriente = value; }
        public List<DatosAdquirientesCopSC> DatosAdquirientesCopSC { get => datosAdquirientesCopSC; set => datosAdquirientesCopSC = value; }
    }
}
