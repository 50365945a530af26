namespace SATProcessCore.StatisticalService {
    using System.Runtime.Serialization;
    using System.ServiceModel;
    using System.ServiceModel.Channels;

    // Client side of the statistics service contract in IService.cs: its data contract and its
    // client, with the members this library uses.

    [DataContract(Name="CLS_ProductCheck_Info", Namespace="http://schemas.datacontract.org/2004/07/StatisticalServiceCore.EntityObjects")]
    public partial class CLS_ProductCheck_Info {
        [DataMember()] public int Id { get; set; }
        [DataMember()] public string Hash { get; set; }
        [DataMember()] public string Producto { get; set; }
        [DataMember()] public string LicenciaMinetra { get; set; }
        [DataMember()] public string LicenciaProducto { get; set; }
        [DataMember()] public System.DateTime FechaVerificacion { get; set; }
        [DataMember()] public string Referencia { get; set; }
    }

    public partial class ServiceClient : ClientBase<IService>, IService {

        public ServiceClient(Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress) {
        }

        public int SubmitCheck(CLS_ProductCheck_Info check) {
            return base.Channel.SubmitCheck(check);
        }

        public System.Threading.Tasks.Task<int> SubmitCheckAsync(CLS_ProductCheck_Info check) {
            return base.Channel.SubmitCheckAsync(check);
        }

        public System.DateTime GetLastProductVerification(string product_name, string hash) {
            return base.Channel.GetLastProductVerification(product_name, hash);
        }

        public System.Threading.Tasks.Task<System.DateTime> GetLastProductVerificationAsync(string product_name, string hash) {
            return base.Channel.GetLastProductVerificationAsync(product_name, hash);
        }

        public int[] SaveStatistics(string datos) {
            return base.Channel.SaveStatistics(datos);
        }

        public System.Threading.Tasks.Task<int[]> SaveStatisticsAsync(string datos) {
            return base.Channel.SaveStatisticsAsync(datos);
        }
    }
}
