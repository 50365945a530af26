/*
 * Adapts the Guardata foreign-trade complement data access to the SAT books by overriding the book
 * names and field-name sets that the base DAO declares as overridable. BookName is the parent
 * book, and BookName2 and BookName3 are its child books for goods and for their specific
 * descriptions. Each FieldName property returns one of the SAT field-name objects created with the
 * instance, so every call on the same instance sees the same objects.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.ComercioExterior
{
    /// <summary>
    /// Capa de accesso a datos de CFDI Comercio Exterior 
    /// </summary>
    public class CLS_gComercioExteriorSAT_DAL : CLS_gComercioExteriorDAO
    {
        string HeaderTableName = string.Empty;
        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        public CLS_gComercioExteriorSAT_DAL() { }

        #endregion

        #region Metodos Heredados
        /// <summary>
        /// Devuelve la tabla padre
        /// </summary>
        public override string BookName
        {
            get
            {
                // Parent book name, paired with the field names from FieldName.
                return "ComercioExteriorSAT";
            }
        }
        /// <summary>
        /// Devuelve la tabla hija
        /// </summary>
        public override string BookName2
        {
            get
            {
                // Child book for the goods rows, paired with FieldName2.
                return "ComercioExteriorMercanciaSAT";
            }
        }
        /// <summary>
        /// Devuelve la tabla hija
        /// </summary>
        public override string BookName3
        {
            get
            {
                // Second child book for the specific descriptions of goods, paired with
                // FieldName3.
                return "MercanciaDescripcionEspecificaSAT";
            }
        }
        /// <summary>
        /// Devuelve los campos de la tabla padre
        /// </summary>
        public override CLS_ComercioExteriorInfo.FieldNames FieldName
        {
            get
            {
                // Returns the SAT field-name object through the base field-name type that the
                // override signature requires.
                return fieldname;
            }
        }
        /// <summary>
        /// Devuelve los campos de la tabla hija
        /// </summary>
        public override CLS_Mercancia.FieldNames FieldName2
        {
            get
            {
                return fieldname2;
            }
        }
        /// <summary>
        /// Devuelve los campos de la tabla hija
        /// </summary>
        public override CLS_DescripcionEspecifica.FieldNames FieldName3
        {
            get
            {
                return fieldname3;
            }
        }
        /// <summary>
        /// FieldName4 through FieldName10 follow the same pattern for the issuer, owner, receiver,
        /// recipient and their three address types. Each returns its matching SAT field-name object
        /// below.
        /// </summary>
        public override CLS_Emisor.FieldNames FieldName4
        {
            get
            {
                return fieldname4;
            }
        }
        public override CLS_Propietario.FieldNames FieldName5
        {
            get
            {
                return fieldname5;
            }
        }
        public override CLS_Receptor.FieldNames FieldName6
        {
            get
            {
                return fieldname6;
            }
        }
        public override CLS_Destinatario.FieldNames FieldName7
        {
            get
            {
                return fieldname7;
            }
        }
        public override CLS_DomicilioEmisor.FieldNames FieldName8
        {
            get
            {
                return fieldname8;
            }
        }
        public override CLS_DomicilioReceptor.FieldNames FieldName9
        {
            get
            {
                return fieldname9;
            }
        }
        public override CLS_DomicilioDestinatario.FieldNames FieldName10
        {
            get
            {
                return fieldname10;
            }
        }


        /// <summary>
        /// These objects are created once per DAL instance. The properties above return the same
        /// references on every call.
        /// </summary>
        private CLS_ComercioExteriorSATFieldNames fieldname = new CLS_ComercioExteriorSATFieldNames();
        private CLS_MercanciaSATFieldNames fieldname2 = new CLS_MercanciaSATFieldNames();
        private CLS_DescripcionEspecificaSATFieldNames fieldname3 = new CLS_DescripcionEspecificaSATFieldNames();
        private CLS_EmisorSATFieldNames fieldname4 = new CLS_EmisorSATFieldNames();
        private CLS_PropietarioSATFieldNames fieldname5 = new CLS_PropietarioSATFieldNames();
        private CLS_ReceptorSATFieldNames fieldname6 = new CLS_ReceptorSATFieldNames();
        private CLS_DestinatarioSATFieldNames fieldname7 = new CLS_DestinatarioSATFieldNames();
        private CLS_DomicilioEmisorSATFieldNames fieldname8 = new CLS_DomicilioEmisorSATFieldNames();
        private CLS_DomicilioReceptorSATFieldNames fieldname9 = new CLS_DomicilioReceptorSATFieldNames();
        private CLS_DomicilioDestinatarioSATFieldNames fieldname10 = new CLS_DomicilioDestinatarioSATFieldNames();
        #endregion Metodos Heredados


    }
}
