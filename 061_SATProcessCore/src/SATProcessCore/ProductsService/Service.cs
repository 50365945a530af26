namespace SATProcessCore.ProductsService {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    // Client of the products web service (SATProcessCore_ProductsService_Service), with the
    // operation and types this library uses.

    [WebServiceBinding(Name="ServiceSoap", Namespace="http://tempuri.org/")]
    public partial class Service : SoapHttpClientProtocol {

        public AuthSoapHd AuthSoapHdValue { get; set; }

        public Service() {
            this.Url = global::SATProcessCore.Properties.Settings.Default.SATProcessCore_ProductsService_Service;
        }

        /// <summary>
        /// Products published for a licence and project.
        /// </summary>
        [SoapHeader("AuthSoapHdValue")]
        [SoapDocumentMethod("http://tempuri.org/GetProductos", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public CLS_ProductoInfo[] GetProductos(string license, int projectId) {
            object[] results = this.Invoke("GetProductos", new object[] { license, projectId });
            return ((CLS_ProductoInfo[])(results[0]));
        }
    }

    [XmlRoot(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthSoapHd : SoapHeader {
        public string UserName { get; set; }
        public string Password { get; set; }
    }

    [XmlType(Namespace="http://tempuri.org/")]
    public partial class CLS_ProductoInfo {
        public string Nombre { get; set; }
        public string Version { get; set; }
    }
}
