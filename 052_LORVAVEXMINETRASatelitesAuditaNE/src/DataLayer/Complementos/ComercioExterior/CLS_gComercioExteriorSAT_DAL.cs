using LORVAVEX.EVRERA.CORE.DataLayer;
using LORVAVEX.EVRERA.CORE.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.ComercioExterior
{
    public class CLS_gComercioExteriorSAT_DAL : CLS_gComercioExteriorDAO
    {

        #region Table methods
        public override string BookName { get { return "ComercioExteriorSAT"; } }
        public override string BookName2 { get { return "ComercioExteriorMercanciaSAT"; } }
        public override string BookName3 { get { return "MercanciaDescripcionEspecificaSAT"; } }

        public CLS_gComercioExteriorSAT_DAL()
            : base() { }

        #endregion

        #region variable field names

        private CLS_ComercioExteriorSATFieldNames fieldname = new CLS_ComercioExteriorSATFieldNames();
        CLS_MercanciaSATFieldNames fieldname2 = new CLS_MercanciaSATFieldNames();
        CLS_DescripcionEspecificaSATFieldNames fieldname3 = new CLS_DescripcionEspecificaSATFieldNames();
        CLS_EmisorSATFieldNames fieldname4 = new CLS_EmisorSATFieldNames();
        CLS_PropietarioSATFieldNames fieldname5 = new CLS_PropietarioSATFieldNames();
        CLS_ReceptorSATFieldNames fieldname6 = new CLS_ReceptorSATFieldNames();
        CLS_DestinatarioSATFieldNames fieldname7 = new CLS_DestinatarioSATFieldNames();
        CLS_DomicilioEmisorSATFieldNames fieldname8 = new CLS_DomicilioEmisorSATFieldNames();
        CLS_DomicilioReceptorSATFieldNames fieldname9 = new CLS_DomicilioReceptorSATFieldNames();
        CLS_DomicilioDestinatarioSATFieldNames fieldname10 = new CLS_DomicilioDestinatarioSATFieldNames();

        #endregion

        private string HeaderTableName = string.Empty;

        #region Field Names properties
        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (Cabecero) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_ComercioExteriorInfo.FieldNames FieldName { get { return fieldname; } }

        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (Mercancia) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_Mercancia.FieldNames FieldName2 { get { return fieldname2; } }

        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (DescripcionEspecifica) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_DescripcionEspecifica.FieldNames FieldName3 { get { return fieldname3; } }

        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (Emisor) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_Emisor.FieldNames FieldName4 { get { return fieldname4; } }

        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (Propietario) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_Propietario.FieldNames FieldName5 { get { return fieldname5; } }

        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (Receptor) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_Receptor.FieldNames FieldName6 { get { return fieldname6; } }

        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (Destinatario) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_Destinatario.FieldNames FieldName7 { get { return fieldname7; } }

        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (DomicilioEmisor) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_DomicilioEmisor.FieldNames FieldName8 { get { return fieldname8; } }

        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (DomicilioReceptor) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_DomicilioReceptor.FieldNames FieldName9 { get { return fieldname9; } }

        /// <summary>
        /// Get the field list names related to the Complemento ComercioExterior (DomicilioDestinatario) 
        /// </summary>
        /// <returns>Return an instantiation of FieldNames object with all table fields</returns>
        public override CLS_DomicilioDestinatario.FieldNames FieldName10 { get { return fieldname10; } }

        #endregion

    }
}
