/*
 * Specializes the payment-complement business object for the SAT-sourced tables. It supplies the
 * seven book names and the matching field-name objects that the base class reads through
 * overrides, and it forwards data work to a SAT data-access object. The constructor gives the
 * inherited _ComplementoPagosDAL and the private m_ComplementosPagosSATDAL each a new instance of
 * the same SAT data-access type. CallBack and every method below except GetRepSubPagosAnt go
 * through m_ComplementosPagosSATDAL, while GetRepSubPagosAnt uses _RecepcionPagosDAO.
 */
using System;
using System.Data;

using System.Windows.Forms;

using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.Pagos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_ComplementosPagosSATBAL : CLS_ComplementosPagosBAL
    {
        #region Read-Only

        /// <summary>
        /// Both assignments are needed because base-class code works through _ComplementoPagosDAL
        /// while CallBack and the methods here use m_ComplementosPagosSATDAL. They are two distinct
        /// objects, so a value assigned through CallBack reaches only m_ComplementosPagosSATDAL.
        /// </summary>
        public CLS_ComplementosPagosSATBAL()
        {
            _ComplementoPagosDAL = new CLS_ComplementosPagosSATDAL();
            m_ComplementosPagosSATDAL = new CLS_ComplementosPagosSATDAL();
        }

        /// <summary>
        /// The seven BookName overrides name the tables this SAT variant works with. Each one pairs
        /// with the FieldName override of the same number, for example BookName2 with the CLS_Pago
        /// field names.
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

        /// <summary>
        /// Each FieldName override returns one of the SAT field-name objects created in the field
        /// initializers below. The return type is the base FieldNames type that the base class
        /// expects.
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
        /// Modulo reports the program name taken from this assembly's resources.
        /// </summary>
        public override string Modulo
        {
            get 
            {
                return Properties.Resources.ProgramName;
            }
        }
        #endregion

        #region Read-Write
        /// <summary>
        /// Assigned only in the constructor and used by CallBack and by every method in the Methods
        /// region except GetRepSubPagosAnt.
        /// </summary>
        private CLS_ComplementosPagosSATDAL m_ComplementosPagosSATDAL;

        /// <summary>
        /// These are created once per instance and never reassigned, so each FieldName getter
        /// returns the same object on every call.
        /// </summary>
        private CLS_ComplementosPagosSATFieldsName fieldNames = new CLS_ComplementosPagosSATFieldsName();
        private CLS_PagoSATFieldsName fieldNames2 = new CLS_PagoSATFieldsName();
        private CLS_DoctoRelacionadoSATFieldsName fieldNames3 = new CLS_DoctoRelacionadoSATFieldsName();
        private CLS_ImpuestosSATFieldsName fieldNames4 = new CLS_ImpuestosSATFieldsName();
        private CLS_RetencionSATFieldsName fieldNames5 = new CLS_RetencionSATFieldsName();
        private CLS_TrasladoSATFieldsName fieldNames6 = new CLS_TrasladoSATFieldsName();
        private CLS_PagosTotalesSATFieldsName fieldNames7 = new CLS_PagosTotalesSATFieldsName();

        /// <summary>
        /// Used only by GetRepSubPagosAnt.
        /// </summary>
        private CLS_RecepcionPagosDAO _RecepcionPagosDAO = new CLS_RecepcionPagosDAO();
        /// <summary>
        /// Reads and writes pass straight through to m_ComplementosPagosSATDAL, so the callback
        /// must be assigned before the data-access calls that are meant to use it.
        /// </summary>
        public PROCNASA.BackgroundTask.CLS_BackgroundCallBack CallBack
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

        #region Methods
        /// <summary>
        /// The five string filters go unchanged to the stored-procedure query of
        /// _RecepcionPagosDAO, and its table is returned as is.
        /// </summary>
        public DataTable GetRepSubPagosAnt(string anio, string mes, string rfcemisor, string porfechapago, string vercancelados)
        {
            CLS_RecepcionPagosDAO rp = new CLS_RecepcionPagosDAO();
            return _RecepcionPagosDAO.GetStoredProcedurePagAnt(anio, mes, rfcemisor, porfechapago, vercancelados);
        }

        /// <summary>
        /// The whole table is handed to the data layer with no validation or error wrapping here.
        /// </summary>
        public void actualizarComplementosPago(DataTable dt)
        {
            m_ComplementosPagosSATDAL.actualizarComplementosPago(dt);
        }

        /// <summary>
        /// A non-blank UUIDSAT takes priority, and the lookup then uses that UUID alone and ignores
        /// Year, Month and Origin. For example, UUIDSAT = "  " counts as blank, so the year, month
        /// and origin overload runs instead. Any failure is rethrown as a plain Exception whose
        /// message is prefixed with "GetXMLs:" and carries only the original message text.
        /// </summary>
        public DataTable GetXMLs(int Year, int Month, string Origin, string UUIDSAT)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(UUIDSAT))
                    return m_ComplementosPagosSATDAL.GetXMLSinPagos(UUIDSAT);
                else
                    return m_ComplementosPagosSATDAL.GetXMLSinPagos(Year, Month, Origin);
            }
            catch (Exception e)
            {
                throw new Exception(string.Format("GetXMLs: {0}", e.Message));
            }
        }

        /// <summary>
        /// This method and the four CheckFields methods below each call the same-named method of
        /// m_ComplementosPagosSATDAL with no checks or wrapping, so their exceptions reach the
        /// caller unchanged.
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

        #endregion
    }
}
