/*
 * A named value paired with its runtime Type.
 */
using System;

namespace SATProcessCore.EntityObjects.Customers
{
    public interface IPropiedadInfo
    {
        string Nombre { get; set; }

        Object Valor { get; set; }

        Type Tipo { get; set; }
    }
}
