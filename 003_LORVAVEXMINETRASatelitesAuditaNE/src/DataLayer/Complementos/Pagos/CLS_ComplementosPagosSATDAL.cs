/*
 * Specializes the payment-complement data-access base class by overriding six book-name properties
 * with constant strings and six field-name properties with SAT-specific objects. Each book name is
 * paired with the field-name object of the same index. The field-name objects are created when the
 * instance is built and returned unchanged on every read, so any code reading the properties
 * through the base type gets these SAT values.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Facturak.Data;
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos
{
    public class CLS_ComplementosPagosSATDAL : LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_ComplementosPagosDAL
    {
        /// <summary>
        /// The six field-name objects are assigned only at construction, so the FieldName getters
        /// hand back the same object on every call for this instance.
        /// </summary>
        private CLS_ComplementosPagosSATFieldsName fieldNames = new CLS_ComplementosPagosSATFieldsName();
        private CLS_PagoSATFieldsName fieldNames2 = new CLS_PagoSATFieldsName();
        private CLS_DoctoRelacionadoSATFieldsName fieldNames3 = new CLS_DoctoRelacionadoSATFieldsName();
        private CLS_ImpuestosSATFieldsName fieldNames4 = new CLS_ImpuestosSATFieldsName();
        private CLS_RetencionSATFieldsName fieldNames5 = new CLS_RetencionSATFieldsName();
        private CLS_TrasladoSATFieldsName fieldNames6 = new CLS_TrasladoSATFieldsName();

        /// <summary>
        /// The book names are literals, so they never vary between instances or calls; BookName
        /// through BookName6 each follow this same fixed-return pattern.
        /// </summary>
        public override string BookName
        {
            get
            {
                return "ComplementosPagosSAT";
            }
        }

        public override string BookName2
        {
            get
            {
                return "ComplementosPagosPagoSAT";
            }
        }

        public override string BookName3
        {
            get
            {
                return "ComplementosPagosDoctoRelacionadoSAT";
            }
        }

        public override string BookName4
        {
            get
            {
                return "ComplementosPagosImpuestosSAT";
            }
        }

        public override string BookName5
        {
            get
            {
                return "ComplementosPagosRetencionSAT";
            }
        }

        /// <summary>
        /// BookName6 is paired with FieldName6, both referring to the transfer records.
        /// </summary>
        public override string BookName6
        {
            get
            {
                return "ComplementosPagosTrasladoSAT";
            }
        }

        /// <summary>
        /// The getter returns an SAT subclass object through the base-declared field-name type,
        /// replacing the base value for every caller using the base type.
        /// </summary>
        public override CLS_ComplementosPagosInfo.FieldNames FieldName
        {
            get
            {
                return fieldNames;
            }
        }

        public override CLS_Pago.FieldNames FieldName2
        {
            get
            {
                return fieldNames2;
            }
        }

        public override CLS_DoctoRelacionado.FieldNames FieldName3
        {
            get
            {
                return fieldNames3;
            }
        }

        public override CLS_Impuestos.FieldNames FieldName4
        {
            get
            {
                return fieldNames4;
            }
        }

        public override CLS_Retencion.FieldNames FieldName5
        {
            get
            {
                return fieldNames5;
            }
        }

        /// <summary>
        /// FieldName6 completes the six field-name overrides, each matching the field of the same
        /// number created at construction.
        /// </summary>
        public override CLS_Traslado.FieldNames FieldName6
        {
            get
            {
                return fieldNames6;
            }
        }
    }
}
