using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT
{
    /// <summary>
    /// The settings file of the SAT downloads' monitor (written from the monitor and the windows that read it): how often
    /// and how many downloads and imports run at once, the projects it watches, and its queues of requests waiting to be
    /// downloaded or imported and being downloaded or imported.
    /// </summary>
    public class MonitorSAT
    {
        public MonitorSATConfiguracion Configuracion { get; set; } = new MonitorSATConfiguracion();
        public List<MonitorSATProyecto> Proyectos { get; set; } = new List<MonitorSATProyecto>();
        public List<MonitorSATEnEsperaDeDescarga> EnEsperaDescarga { get; set; } = new List<MonitorSATEnEsperaDeDescarga>();
        public List<MonitorSATDescargando> Descargando { get; set; } = new List<MonitorSATDescargando>();
        public List<MonitorSATEnEsperaDeImportacion> EnEsperaImportacion { get; set; } = new List<MonitorSATEnEsperaDeImportacion>();
        public List<MonitorSATImportando> Importando { get; set; } = new List<MonitorSATImportando>();

        public static MonitorSAT LoadFromFile(string FileName)
        {
            using (var reader = new StreamReader(FileName))
                return (MonitorSAT)new XmlSerializer(typeof(MonitorSAT)).Deserialize(reader);
        }

        public void SaveToFile(string FileName)
        {
            using (var writer = new StreamWriter(FileName))
                new XmlSerializer(typeof(MonitorSAT)).Serialize(writer, this);
        }
    }

    public class MonitorSATConfiguracion
    {
        /// <summary>The folder the monitor's service is installed in.</summary>
        public string RutaInstalacion { get; set; }
        /// <summary>Minutes between the monitor's passes.</summary>
        public int Frecuencia { get; set; }
        /// <summary>Downloads run at once (0: no limit).</summary>
        public int DescargasSimultaneas { get; set; }
        /// <summary>Imports run at once (0: no limit).</summary>
        public int ImportacionesSimultaneas { get; set; }
        /// <summary>Imports of one project run at once (0: no limit).</summary>
        public int ImportacionesPorEmpresa { get; set; }
        /// <summary>Hours a request lives.</summary>
        public int HorasDeVida { get; set; }
    }

    public class MonitorSATProyecto
    {
        public int IdProyecto { get; set; }
        public string RFCEmpresa { get; set; }
    }

    /// <summary>A request of a project in one of the monitor's queues.</summary>
    public class MonitorSATDescargando
    {
        /// <summary>The request's document in the project's requests book.</summary>
        public int NumDocSolicitud { get; set; }
        /// <summary>The request's identifier at the SAT.</summary>
        public string IdSolicitudSAT { get; set; }
        public int IdProyecto { get; set; }
    }

    public class MonitorSATImportando : MonitorSATDescargando
    {
    }

    public class MonitorSATEnEsperaDeDescarga : MonitorSATDescargando
    {
        /// <summary>The place in the queue (1 first).</summary>
        public int Prioridad { get; set; }
    }

    public class MonitorSATEnEsperaDeImportacion : MonitorSATEnEsperaDeDescarga
    {
    }
}
