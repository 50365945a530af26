/*
 * Reads a .config XML file and, for the first client endpoint whose contract attribute matches the
 * given name (ignoring case), builds a WSHttpBinding and an EndpointAddress and exposes them
 * through the two properties. Both constructors call FindServiceModel. It parses the file, walks
 * system.serviceModel/client, reads bindingConfiguration and address through GetAttributeValue,
 * and hands them to SetBinding and SetEndpoint. If the section, the client element or a match is
 * missing, both properties stay null, so callers must check them.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.ServiceModel;
using System.Text;
using System.Xml.Linq;

namespace ConnectorSATCore.BusinessLayer
{
    internal class CLS_SupportServiceModel
    {
        public EndpointAddress EndpointAddress_ { get; set; }
        public WSHttpBinding WSHttpBinding_ { get; set; }
        //Constructor.
        public CLS_SupportServiceModel(string contract_name)
        {
            //Get the configuration file from the calling assembly.
            string config_filename = Assembly.GetCallingAssembly().Location + ".config";

            //Find the indicated service model client data.
            FindServiceModel(contract_name, config_filename);
        } //Constructor.
        //Constructor.
        public CLS_SupportServiceModel(string contract_name, string assembly_filename_config)
        {
            //Find the indicated service model client data.
            FindServiceModel(contract_name, assembly_filename_config);
        } //Constructor.

        //Search the section with the enpoint address and binding.
        private void FindServiceModel(string contract_name, string assembly_filename_config)
        {
            // Cleared first so that a search that finds nothing leaves both properties null.
            EndpointAddress_ = null;
            WSHttpBinding_ = null;

            if (!File.Exists(assembly_filename_config)) throw new System.IO.FileNotFoundException(string.Format("No se encontró el archivo [{0}].", assembly_filename_config));

            string xmlData = File.ReadAllText(assembly_filename_config, Encoding.UTF8);

            // XElement.Parse returns the root element, so system.serviceModel must be a direct
            // child of the root, such as configuration.
            XElement xml = XElement.Parse(xmlData);

            XElement xmlSystemServiceModel = xml.Element("system.serviceModel");

            if (xmlSystemServiceModel == null) return;

            XElement xmlClient = xmlSystemServiceModel.Element("client");

            if (xmlClient == null) return;

            List<XNode> ClientNodes = xmlClient.Nodes().ToList();

            if (ClientNodes.Count > 0)
            {
                foreach (XElement node in ClientNodes.OfType<XElement>())
                {
                    // A node without a contract attribute makes the Value access throw, and an
                    // unusable address makes SetEndpoint throw. The empty catch then skips that
                    // node and the loop tries the next one.
                    try
                    {
                        XAttribute attribute = node.Attribute("contract");
                        string contract_value = attribute.Value;
                        if (contract_value.Equals(contract_name, StringComparison.OrdinalIgnoreCase))
                        {
                            WSHttpBinding binding = SetBinding(GetAttributeValue(node, "bindingConfiguration"));
                            EndpointAddress endpoint = SetEndpoint(GetAttributeValue(node, "address"));

                            // Both properties are assigned only after both objects are built, so a
                            // failure in either call leaves both null.
                            WSHttpBinding_ = binding;
                            EndpointAddress_ = endpoint;

                            return;
                        }

                        continue;
                    }
                    catch { }
                }
            }
        } //Search the section with the enpoint address and binding.

        private string GetAttributeValue(XElement node, string attribute_name)
        {
            try
            {
                XAttribute Attribute = node.Attribute(attribute_name);

                // A missing attribute leaves Attribute null, and the resulting exception is caught
                // below. Missing and whitespace-only values both come back as "".
                return string.IsNullOrWhiteSpace(Attribute.Value) ? "" : Attribute.Value;
            }
            catch
            {
                return "";
            }
        }

        private WSHttpBinding SetBinding(string binding_name)
        {
            //Security to XML
            var result = new WSHttpBinding();

            // Only the name comes from the config. The settings of that named binding are not
            // read, and the security below is always applied.
            if (!string.IsNullOrEmpty(binding_name)) result.Name = binding_name;

            // TransportWithMessageCredential secures the HTTPS transport and sends a user name
            // credential inside the SOAP message.
            result.Security.Mode = SecurityMode.TransportWithMessageCredential;
            result.Security.Transport.ClientCredentialType = HttpClientCredentialType.None;
            result.Security.Message.ClientCredentialType = MessageCredentialType.UserName;

            return result;
        }

        //Set the endpoint with its adress.
        private EndpointAddress SetEndpoint(string adress)
        {
            // An empty or relative address makes the Uri constructor throw, which FindServiceModel
            // treats as a non-matching node.
            Uri uriAdress = new Uri(adress);
            EndpointAddress result = new EndpointAddress(uriAdress);

            return result;
        } //Set the endpoint with its adress.
    } //CLASS.
}
