using System.Runtime.Serialization;
using System.ServiceModel;

namespace CFDLib.Ecodex.Real.Timbrado
{
    /// <summary>The CFDI sent for stamping and, on return, the stamped CFDI.</summary>
    [DataContract(Name = "ComprobanteXML", Namespace = "http://Ecodex.WS.Model/2011/CFDI")]
    public class ComprobanteXML
    {
        [DataMember]
        public string DatosXML { get; set; }
    }

    [ServiceContract(Namespace = "http://Ecodex.WS.Model/2011/CFDI", ConfigurationName = "CFDLib.Ecodex.Real.Timbrado.ITimbrado")]
    public interface ITimbrado
    {
        [OperationContract]
        void TimbraXML(string Token, ref ComprobanteXML ComprobanteXML, string RFC, ref long TransaccionID);
    }

    /// <summary>
    /// Ecodex stamping client; its address and binding come from the named endpoint of the
    /// host program's .config file.
    /// </summary>
    public class TimbradoClient : ClientBase<ITimbrado>, ITimbrado
    {
        public TimbradoClient(string endpointConfigurationName) : base(endpointConfigurationName)
        {
        }

        public void TimbraXML(string Token, ref ComprobanteXML ComprobanteXML, string RFC, ref long TransaccionID)
        {
            this.Channel.TimbraXML(Token, ref ComprobanteXML, RFC, ref TransaccionID);
        }
    }
}
