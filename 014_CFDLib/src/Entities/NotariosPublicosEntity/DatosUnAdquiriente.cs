/*
 * Holds a single acquirer's name parts, RFC and CURP as strings with plain accessors. Unlike
 * DatosAdquirientesCopSC it carries no Porcentaje, and all fields stay null until assigned.
 */
namespace CFDLib.Entities.NotariosPublicosEntity
{
    public class DatosUnAdquiriente
    {
        string nombre;
        string apellidoPaterno;
        string apellidoMaterno;
        string rFC;
        string cURP;
        public string Nombre { get => nombre; set => nombre = value; }
        public string ApellidoPaterno { get => apellidoPaterno; set => apellidoPaterno = value; }
        public string ApellidoMaterno { get => apellidoMaterno; set => apellidoMaterno = value; }
        public string RFC { get => rFC; set => rFC = value; }
        public string CURP { get => cURP; set => cURP = value; }
    }
}
