/*
 * Specializes a comercio exterior data-access base class by overriding its name properties with
 * fixed values: three book names and ten field-name objects, one per entity type. Each field-name
 * object is created once, when an instance is built, and is then returned on every read. Because
 * these are overrides, any code that reads the properties through the base type gets these SAT
 * values without knowing the subclass.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Guardata;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.ComercioExterior
{
    public class CLS_gComercioExteriorSAT_DAL : CLS_gComercioExteriorDAO
    {
        private String HeaderTableName = String.Empty;

        /// <summary>
        /// The ten field-name objects are assigned only here, at construction, so each FieldName
        /// getter below returns the same object for the life of this instance rather than building
        /// a new one per call.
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

        /// <summary>
        /// The getter returns a literal, so the book name never depends on instance state and is
        /// identical for every instance and every call; BookName2 and BookName3 follow the same
        /// pattern with their own names.
        /// </summary>
        public override string BookName
        {
            get
            {
                return "ComercioExteriorSAT";
            }
        }

        public override string BookName2
        {
            get
            {
                return "ComercioExteriorMercanciaSAT";
            }
        }

        public override string BookName3
        {
            get
            {
                return "MercanciaDescripcionEspecificaSAT";
            }
        }

        /// <summary>
        /// The getter returns an SAT-specific object typed as the field-name type the base class
        /// declares, so callers working against the base type receive SAT field names in its place.
        /// </summary>
        public override CLS_ComercioExteriorInfo.FieldNames FieldName
        {
            get
            {
                return fieldname;
            }
        }

        public override CLS_Mercancia.FieldNames FieldName2
        {
            get
            {
                return fieldname2;
            }
        }

        public override CLS_DescripcionEspecifica.FieldNames FieldName3
        {
            get
            {
                return fieldname3;
            }
        }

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

        /// <summary>
        /// FieldName8 through FieldName10 return the three address field-name objects, paired with
        /// the issuer, receiver and addressee types in that order.
        /// </summary>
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

        /// <summary>
        /// FieldName10 is the last override in the class; all ten getters share the same shape,
        /// returning the matching field created at construction.
        /// </summary>
        public override CLS_DomicilioDestinatario.FieldNames FieldName10
        {
            get
            {
                return fieldname10;
            }
        }
    }
}
