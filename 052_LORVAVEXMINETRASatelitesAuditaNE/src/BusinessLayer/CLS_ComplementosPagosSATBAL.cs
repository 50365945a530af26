/*
 * Adapts the shared payment-complement business logic to SAT-specific storage. It supplies seven
 * fixed book names and seven field-name sets covering the payment header, payments, related
 * documents, taxes, withholdings, transfers and totals, and forwards its own operations to a SAT
 * data-access object. The constructor creates two separate data-access instances: one goes into
 * the inherited field and one is kept privately for the methods declared here. A callback assigned
 * through CallBack therefore reaches only the private instance. Reports on earlier payments go
 * through a separate receipt DAO instead.
 */
using System;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BackgroundTask2;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_ComplementosPagosSATBAL : CLS_ComplementosPagosBAL
    {

        /// <summary>
        /// Private data-access instance used by every method and by CallBack in this class; it is a
        /// different object from the inherited _ComplementoPagosDAL.
        /// </summary>
        private CLS_ComplementosPagosSATDAL m_ComplementosPagosSATDAL;
        /// <summary>
        /// Receipt DAO used only by GetRepSubPagosAnt.
        /// </summary>
        private CLS_RecepcionPagosDAO _RecepcionPagosDAO = new CLS_RecepcionPagosDAO();
        /// <summary>
        /// Field-name sets are created once per instance, and each FieldName getter returns the
        /// same object on every call.
        /// </summary>
        private CLS_ComplementosPagosSATFieldsName fieldNames = new CLS_ComplementosPagosSATFieldsName();
        private CLS_PagoSATFieldsName fieldNames2 = new CLS_PagoSATFieldsName();
        private CLS_DoctoRelacionadoSATFieldsName fieldNames3 = new CLS_DoctoRelacionadoSATFieldsName();
        private CLS_ImpuestosSATFieldsName fieldNames4 = new CLS_ImpuestosSATFieldsName();
        private CLS_RetencionSATFieldsName fieldNames5 = new CLS_RetencionSATFieldsName();
        private CLS_TrasladoSATFieldsName fieldNames6 = new CLS_TrasladoSATFieldsName();
        private CLS_PagosTotalesSATFieldsName fieldNames7 = new CLS_PagosTotalesSATFieldsName();

        public CLS_ComplementosPagosSATBAL()
        {
            // Fills the inherited data-access field so that base-class operations also work
            // against the SAT tables.
            _ComplementoPagosDAL = new CLS_ComplementosPagosSATDAL();

            m_ComplementosPagosSATDAL = new CLS_ComplementosPagosSATDAL();
        }

        #region Propiedades
        /// <summary>
        /// Each BookNameN override returns a fixed SAT book name, and the numeric suffix lines up
        /// with the matching FieldNameN getter below.
        /// </summary>
        public override string BookName
        {
            get { return "ComplementosPagosSAT"; }
        }
        public override string BookName2
        {
            get { return "ComplementosPagosPagoSAT"; }
        }
        public override string BookName3
        {
            get { return "ComplementosPagosDoctoRelacionadoSAT"; }
        }
        public override string BookName4
        {
            get { return "ComplementosPagosImpuestosSAT"; }
        }
        public override string BookName5
        {
            get { return "ComplementosPagosRetencionSAT"; }
        }
        public override string BookName6
        {
            get { return "ComplementosPagosTrasladoSAT"; }
        }
        public override string BookName7
        {
            get { return "ComplementosPagosTotalesSAT"; }
        }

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
        public override CLS_Traslado.FieldNames FieldName6
        {
            get
            {
                return fieldNames6;
            }
        }
        public override CLS_PagosTotales.FieldNames FieldName7
        {
            get
            {
                return fieldNames7;
            }
        }

        /// <summary>
        /// The module name is read from the project resources, not hard-coded.
        /// </summary>
        public override string Modulo { get { return Resources.ProgramName; } }

        /// <summary>
        /// Reads and writes the callback on the private data-access instance only, so progress from
        /// operations that run through the inherited data-access object does not use it.
        /// </summary>
        public EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack
        {
            get
            {
                return m_ComplementosPagosSATDAL.CallBack;
            }
            set
            {
                m_ComplementosPagosSATDAL.CallBack = value;
            }
        }

        #endregion

        /// <summary>
        /// All filters, including the month and flag values, are passed through as strings and
        /// reach the stored procedure unchanged.
        /// </summary>
        public DataTable GetRepSubPagosAnt(string anio, string mes, string rfcemisor, string porfechapago, string vercancelados)
        {
            return _RecepcionPagosDAO.GetStoredProcedurePagAnt(anio, mes, rfcemisor, porfechapago, vercancelados);
        }

        public void actualizarComplementosPago(DataTable dt)
        {
            m_ComplementosPagosSATDAL.actualizarComplementosPago(dt);
        }

        /// <summary>
        /// A non-blank UUIDSAT takes precedence, and Year, Month and Origin are then ignored.
        /// Example: UUIDSAT " " is whitespace, so the Year/Month/Origin overload runs. Errors are
        /// rethrown with only the message kept, prefixed with "GetXMLs: ".
        /// </summary>
        public DataTable GetXMLs(int Year, int Month, string Origin, string UUIDSAT)
        {
            try
            {
                if (!String.IsNullOrWhiteSpace(UUIDSAT))
                {
                    return m_ComplementosPagosSATDAL.GetXMLSinPagos(UUIDSAT);
                }

                return m_ComplementosPagosSATDAL.GetXMLSinPagos(Year, Month, Origin);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetXMLs: {0}", ex.Message));
            }
        }

        /// <summary>
        /// The remaining methods forward schema alterations and field checks straight to the
        /// private data-access instance.
        /// </summary>
        public void AlterTipoFactorANDTasaOCuota()
        {
            m_ComplementosPagosSATDAL.AlterTipoFactorANDTasaOCuota();
        }

        public void CheckFieldsPagosPagosSAT()
        {
            m_ComplementosPagosSATDAL.CheckFieldsPagosPagosSAT();
        }

        public void CheckFieldsDoctoRelacionadoSAT()
        {
            m_ComplementosPagosSATDAL.CheckFieldsDoctoRelacionadoSAT();
        }

        public void CheckFieldsPagosRetencionSAT()
        {
            m_ComplementosPagosSATDAL.CheckFieldsPagosRetencionSAT();
        }

        public void CheckFieldsPagosTrasladoSAT()
        {
            m_ComplementosPagosSATDAL.CheckFieldsPagosTrasladoSAT();
        }

    }
}
