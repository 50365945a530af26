using System;
using ConnectorSATCore;
using ConnectorSATCore.EntityObjects;
using ConnectorSATCore.EntityObjects.Interfaces;
using SATProcessCore.EntityObjects.ConnectorSAT;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// The project's FIEL as a PFX file (the certificate the SAT web services sign with).
    /// </summary>
    public class CLS_PFX
    {
        private readonly string ConnectionString;
        private readonly string ProjectId;

        public CLS_PFX(string ConnectionString, string ProjectId)
        {
            this.ConnectionString = ConnectionString;
            this.ProjectId = ProjectId;
        }

        /// <summary>
        /// Builds the PFX from the FIEL saved in the project's book and writes it to the
        /// project's temporary folder; throws when the project has no usable FIEL.
        /// </summary>
        public ICertificate GetCertificate()
        {
            CLS_FIEL_Info.PFX pfx = new CLS_FIEL_BAL(ConnectionString).GetPfx();
            if (pfx == null)
                throw new Exception("GetCertificate: No fué posible obtener la FIEL del proyecto " + ProjectId);
            pfx.SaveToDisk(ProjectId);
            return new CLS_Certificate(pfx.PfxFilePath, pfx.Password);
        }
    }
}
