using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using System;

namespace SATProcessCore.BusinessLayer.Configuration.Service
{
    /// <summary>
    /// Reads and writes the service configuration through its data access object.
    /// </summary>
    public class CLS_Configuration_BAL
    {
        /// <summary>
        /// Objeto de acceso a datos
        /// </summary>
        private SATProcessCore.DataLayer.Configuration.Service.CLS_Configuration_DAL _Configuration_DAL;

        /// <summary>
        /// Obtiene una instancia de la clase CLS_Configuration_BAL
        /// </summary>
        public CLS_Configuration_BAL()
        {
            _Configuration_DAL = new SATProcessCore.DataLayer.Configuration.Service.CLS_Configuration_DAL();
        }

        /// <summary>
        /// Obtiene una instancia de la clase CLS_Configuration_BAL
        /// </summary>
        /// <param name="pathFile">Ruta absoluta del archivo de configuraciónn</param>
        public CLS_Configuration_BAL(string pathFile)
        {
            _Configuration_DAL = new SATProcessCore.DataLayer.Configuration.Service.CLS_Configuration_DAL(pathFile);
        }

        /// <summary>
        /// Obtiene la configuración actual
        /// </summary>
        /// <returns>objeto que contiene la configuración</returns>
        public SATProcessCore.EntityObjects.Configuration.Service.CLS_Configuration_Info GetConfiguration()
        {
            return _Configuration_DAL.GetConfiguration();
        }

        /// <summary>
        /// Obtiene la configuración por defecto de la aplicación
        /// </summary>
        /// <returns>objeto que contiene la configuración por defecto</returns>
        public SATProcessCore.EntityObjects.Configuration.Service.CLS_Configuration_Info GetDefaultConfiguration()
        {
            return _Configuration_DAL.DEFAULT_CONFIGURATION;
        }

        /// <summary>
        /// Guarda la configuración en un archivo
        /// </summary>
        /// <param name="configuration">Objeto que contiene la configuración de la aplicación</param>
        public void SaveToFile(SATProcessCore.EntityObjects.Configuration.Service.CLS_Configuration_Info configuration, CLS_EstuderConfigurationInfo _ProjectConfiguration)
        {
            try
            {
                // The service file is written before the project configuration; if the second save
                // fails, the first stays written.
                _Configuration_DAL.SaveToFile(configuration);
                CLS_ClientConfiguration cls_ClientConfiguration = new CLS_ClientConfiguration();
                cls_ClientConfiguration.Save(_ProjectConfiguration);
            }
            catch (Exception ex)
            {
                // The original exception is kept as the inner exception.
                throw new Exception("SaveToFile: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Carga la configuración desde un archivo
        /// </summary>
        /// <returns>Objeto que contiene la configuración de la aplicación</returns>
        public SATProcessCore.EntityObjects.Configuration.Service.CLS_Configuration_Info LoadFromFile()
        {
            return _Configuration_DAL.LoadFromFile();
        }
    }
}
