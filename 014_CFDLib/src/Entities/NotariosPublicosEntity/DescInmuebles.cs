/*
 * Wraps a list of DescInmueble behind one property; the list is null until assigned.
 */
using System.Collections.Generic;

namespace CFDLib.Entities.NotariosPublicosEntity
{
    public class DescInmuebles
    {
        List<DescInmueble> descInmueble; 
        public List<DescInmueble> DescInmueble { get => descInmueble; set => descInmueble = value; }

    }
}
