/*
 * Holds one person's name parts, RFC, CURP and a decimal Porcentaje behind plain expression-bodied
 * accessors. Nothing checks the formats, and nothing here makes the Porcentaje values across a
 * list add up to any total.
 */
namespace CFDLib.Entities.NotariosPublicosEntity
{
    public class DatosAdquirientesCopSC
    {
        string nombre;
        string apellidoPaterno;
        string apellidoMaterno;
        string rFC;
        string cURP;
        decimal porcentaje;
        public string Nombre { get => nombre; set => nombre = value; }
        public string ApellidoPaterno { get => apellidoPaterno; set => apellidoPaterno = value; }
        public string ApellidoMaterno { get => apellidoMaterno; set => apellidoMaterno = value; }
        public string RFC { get => rFC; set => rFC = value; }
        public string CURP { get => cURP; set => cURP = value; }
        public decimal Porcentaje { get => porcentaje; set => porcentaje = value; }
    }
}
