namespace SATProcessCore.SATProcessWS {
    using System.Runtime.Serialization;

    // Data contracts of the SATProcess service that the operations in Reference.ServiceContract.cs exchange;
    // only the members that this library reads or sets.

    [DataContract(Name="CLS_SolicitudUsuario_Info", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
    public partial class CLS_SolicitudUsuario_Info {

        [DataContract(Name="CLS_SolicitudUsuario_Info.Estatus_Solicitud", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
        public enum Estatus_Solicitud : int {
            [EnumMember()] Procesando = 0,
            [EnumMember()] Detenido = 1,
            [EnumMember()] Completado = 2,
            [EnumMember()] EnEspera = 3,
        }

        [DataContract(Name="CLS_SolicitudUsuario_Info.Tipo_Comprobante", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
        public enum Tipo_Comprobante : int {
            [EnumMember()] Emitidos = 0,
            [EnumMember()] Recibidos = 1,
            [EnumMember()] Emitidos_Recibidos = 2,
        }

        [DataContract(Name="CLS_SolicitudUsuario_Info.Modo_Envio", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
        public enum Modo_Envio : int {
            [EnumMember()] Usuario = 0,
            [EnumMember()] ServerZero = 1,
            [EnumMember()] AuditaNetService = 2,
        }

        [DataContract(Name="CLS_SolicitudUsuario_Info.Tipo_Repaso", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
        public enum Tipo_Repaso : int {
            [EnumMember()] Semanal = 0,
            [EnumMember()] Mensual = 1,
            [EnumMember()] Especial = 2,
        }

        [DataMember()] public bool CFDI { get; set; }
        [DataMember()] public bool CheckCFDI { get; set; }
        [DataMember()] public bool CheckMetadatos { get; set; }
        [DataMember()] public bool CheckSolicitudesSAT { get; set; }
        [DataMember()] public Estatus_Solicitud EstatusSolicitud { get; set; }
        [DataMember()] public System.DateTime Fecha { get; set; }
        [DataMember()] public System.DateTime FechaFinal { get; set; }
        [DataMember()] public System.DateTime FechaInicial { get; set; }
        [DataMember()] public string IdInterno { get; set; }
        [DataMember()] public int IdProject { get; set; }
        [DataMember()] public int IdRepaso { get; set; }
        [DataMember()] public bool IsACheck { get; set; }
        [DataMember()] public string Licencia { get; set; }
        [DataMember()] public string Mensaje { get; set; }
        [DataMember()] public bool Metadatos { get; set; }
        [DataMember()] public Modo_Envio ModoEnvio { get; set; }
        [DataMember()] public string NombreProyecto { get; set; }
        [DataMember()] public double PorcentajeDescarga { get; set; }
        [DataMember()] public Tipo_Comprobante TipoComprobante { get; set; }
        [DataMember()] public Tipo_Repaso TipoRepaso { get; set; }
        [DataMember()] public string TipoSolicitud { get; set; }
        [DataMember()] public int TotalComprobantes { get; set; }
    }

    [DataContract(Name="CLS_DefaultEmails_Info", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects")]
    public partial class CLS_DefaultEmails_Info {
        [DataMember()] public string Email { get; set; }
    }

    [DataContract(Name="CLS_HistoricalConfiguration_Info", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects.Historics")]
    public partial class CLS_HistoricalConfiguration_Info {
        [DataMember()] public string License { get; set; }
        [DataMember()] public int CentralProjectID { get; set; }
        [DataMember()] public string CentralProjectCode { get; set; }
        [DataMember()] public string CentralProjectName { get; set; }
        [DataMember()] public bool Active { get; set; }
        [DataMember()] public ExecutionType ExecutionType { get; set; }
        [DataMember()] public int ExecutionDay { get; set; }
        [DataMember()] public System.DateTime ExecutionTime { get; set; }
        [DataMember()] public bool IsDefaultConfiguration { get; set; }
        [DataMember()] public bool ExecutedCorrectly { get; set; }
        [DataMember()] public System.DateTime LastExecution { get; set; }
        [DataMember()] public string Email { get; set; }
        [DataMember()] public CLS_HistoricalConfigurationDetail_Info[] Projects { get; set; }
    }

    [DataContract(Name="CLS_HistoricalConfigurationDetail_Info", Namespace="http://schemas.datacontract.org/2004/07/SATProcessWSCore.EntityObjects.Historics")]
    public partial class CLS_HistoricalConfigurationDetail_Info {
        [DataMember()] public int ProjectID { get; set; }
        [DataMember()] public string ProjectCode { get; set; }
        [DataMember()] public string ProjectName { get; set; }
        [DataMember()] public bool Process { get; set; }
        [DataMember()] public int StartYear { get; set; }
        [DataMember()] public int StartMonth { get; set; }
        [DataMember()] public bool UntilActualDate { get; set; }
        [DataMember()] public int EndYear { get; set; }
        [DataMember()] public int EndMonth { get; set; }
        [DataMember()] public bool ImportIncidents { get; set; }
    }
}
