/*
 * Builds a CLS_PFX from the connection string and the project id as text, and returns the
 * certificate given by its GetCertificate.
 */
namespace SATProcessCore.BusinessLayer
{
    using ConnectorSATCore.EntityObjects.Interfaces;
    using SATProcessCore.BusinessLayer;

    /// <summary>
    /// Business Layer para certificados PFX.
    /// </summary>
    public class CLS_Certificate_BAL
    {
        public ICertificate GetByConnection(string connectionString, int idProject)
        {
            var pfxBAL = new CLS_PFX(connectionString, idProject.ToString());
            return pfxBAL.GetCertificate();
        }
    }
}
