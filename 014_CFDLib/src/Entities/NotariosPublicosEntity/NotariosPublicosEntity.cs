/*
 * Root object that ties together a version string, the property list and the operation, notary,
 * enajenante and acquirer data, all null until set. DescInmuebles is typed as List<DescInmueble>
 * directly rather than as the DescInmuebles wrapper class. The DatosOeracion property reads and
 * writes the datosOperacion field.
 */
using System;
using System.Collections.Generic;

namespace CFDLib.Entities.NotariosPublicosEntity
{
    public class NotariosPublicosEntity
    {
        string version;

        List<DescInmueble> descInmuebles;

        DatosOperacion datosOperacion;

        DatosNotario datosNotario;

        DatosEnajenante datosEnajenante;

        DatosAdquirientee datosAdquiriente;

        public string Version { get => version; set => version = value; }
        public List<DescInmueble> DescInmuebles { get => descInmuebles; set => descInmuebles = value; }
        public DatosOperacion DatosOeracion { get => datosOperacion; set => datosOperacion = value; }
        public DatosNotario DatosNotario { get => datosNotario; set => datosNotario = value; }
        public DatosEnajenante DatosEnajenante { get => datosEnajenante; set => datosEnajenante = value; }
        public DatosAdquirientee DatosAdquiriente { get => datosAdquiriente; set => datosAdquiriente = value; }
    }
}
