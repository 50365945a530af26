using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// The child elements of a CFDI's Comprobante in the order its schema sets them, which the loader uses to put a
    /// document's children back in order (written from CLS_LoaderDataSet, which names them by element name).
    /// </summary>
    public class CfdiNodes
    {
        public string NodeName { get; set; }

        public CfdiNodes(string nodeName)
        {
            NodeName = nodeName;
        }

        /// <summary>The children of a CFDI 3.3 Comprobante (http://www.sat.gob.mx/cfd/3), in schema order.</summary>
        public static List<CfdiNodes> Schema33()
        {
            List<CfdiNodes> nodes = new List<CfdiNodes>();
            foreach (string name in new[] { "CfdiRelacionados", "Emisor", "Receptor", "Conceptos", "Impuestos", "Complemento", "Addenda" })
                nodes.Add(new CfdiNodes(name));
            return nodes;
        }
    }
}
