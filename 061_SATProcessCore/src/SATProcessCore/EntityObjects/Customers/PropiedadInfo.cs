/*
 * Pairs a property name with an untyped value and the System.Type that describes it.
 */
using System;

namespace SATProcessCore.EntityObjects.Customers
{
    public class PropiedadInfo : IPropiedadInfo
    {
        public string Nombre { get; set; }
        public object Valor { get; set; }
        public System.Type Tipo { get; set; }
    }
}
