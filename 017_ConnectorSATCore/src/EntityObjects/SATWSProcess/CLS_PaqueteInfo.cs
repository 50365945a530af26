using ConnectorSATCore.EntityObjects.Interfaces;

namespace ConnectorSATCore.EntityObjects.SATWSProcess
{
    public class CLS_PaqueteInfo : IPaquete
    {
        public string IdPaquete { get; set; }
        public bool Downloaded { get; set; }
    }
}
