/*
 * Mirrors DatosAdquirientee for the enajenante side: a CoproSocConyugalE string, one
 * DatosUnEnajenante and a list of DatosEnajenanteCopSC. All are null until set and are stored by
 * reference without copying.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.NotariosPublicosEntity
{
    public class DatosEnajenante
    {
        string copSocConyugalE;

        DatosUnEnajenante datosUnEnajenante;

        List<DatosEnajenanteCopSC> datosEnajenanteCopSC;

        public string CoproSocConyugalE { get => copSocConyugalE; set => copSocConyugalE = value; }
        public DatosUnEnajenante DatosUnEnajenante { get => datosUnEnajenante; set => datosUnEnajenante = value; }
        public List<DatosEnajenanteCopSC> DatosEnajenanteCopSC { get => datosEnajenanteCopSC; set => datosEnajenanteCopSC = value; }
    }
}
