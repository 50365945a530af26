/*
 * Binds the inherited payment-complement business logic to the SAT variant of its data. The
 * constructor swaps in the SAT data-access object. Six book names and six field-name sets are
 * returned as overrides, one pair per level of the complement: complement, payment, related
 * document, taxes, retention and transfer. A separate query returns an issuer's previous payments
 * for a year and month through the reception-payments DAO.
 */
using LORVAVEX.MINETRA.Satelites.Facturak.Entity;
using LORVAVEX.MINETRA.Satelites.Facturak.Business;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer

{
    public class CLS_ComplementosPagosSATBAL : CLS_ComplementosPagosBAL
    {
        // DAO
        Complementos.Pagos.CLS_RecepcionPagosDAO _RecepcionPagosDAO = new Complementos.Pagos.CLS_RecepcionPagosDAO();
        /// <summary>
        /// Each field-name object is created once per instance, so every read of the matching
        /// FieldName property returns the same object. fieldNames through fieldNames6 back
        /// FieldName through FieldName6 in that order.
        /// </summary>
        CLS_ComplementosPagosSATFieldsName fieldNames = new CLS_ComplementosPagosSATFieldsName();
        CLS_PagoSATFieldsName fieldNames2 = new CLS_PagoSATFieldsName();
        CLS_DoctoRelacionadoSATFieldsName fieldNames3 = new CLS_DoctoRelacionadoSATFieldsName();
        CLS_ImpuestosSATFieldsName fieldNames4 = new CLS_ImpuestosSATFieldsName();
        CLS_RetencionSATFieldsName fieldNames5 = new CLS_RetencionSATFieldsName();
        CLS_TrasladoSATFieldsName fieldNames6 = new CLS_TrasladoSATFieldsName();

        public CLS_ComplementosPagosSATBAL()
        {
            // Replaces the inherited data-access object with the SAT implementation, so base-class
            // operations that go through _ComplementoPagosDAL work on the SAT data.
            _ComplementoPagosDAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos.CLS_ComplementosPagosSATDAL();
        }

        /// <summary>
        /// Nombre del book de la entidad.
        /// </summary>
        public override string BookName
        {
            get { return "ComplementosPagosSAT"; }
        }
        /// <summary>
        /// BookName2 to BookName6 pair by number with FieldName2 to FieldName6, so a changed book
        /// name must stay aligned with its field-name set.
        /// </summary>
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

        public override CLS_ComplementosPagosInfo.FieldNames FieldName
        {
            get { return fieldNames; }
        }
        public override CLS_Pago.FieldNames FieldName2
        {
            get { return fieldNames2; }
        }
        public override CLS_DoctoRelacionado.FieldNames FieldName3
        {
            get { return fieldNames3; }
        }
        public override CLS_Impuestos.FieldNames FieldName4
        {
            get { return fieldNames4; }
        }
        public override CLS_Retencion.FieldNames FieldName5
        {
            get { return fieldNames5; }
        }
        public override CLS_Traslado.FieldNames FieldName6
        {
            get { return fieldNames6; }
        }
        /// <summary>
        /// Nombre del modulo.
        /// </summary>
        public override string Modulo
        {
            // Read from the project resources, so the module name follows the ProgramName resource
            // value.
            get { return Properties.Resources.ProgramName; }
        }

        /// <summary>
        /// Consulta los pagos anteriores de un emisor en el periodo indicado.
        /// </summary>
        /// <param name="anio">Año del periodo.</param>
        /// <param name="mes">Mes del periodo.</param>
        /// <param name="rfcemisor">Rfc del emisor.</param>                
        public DataTable GetRepSubPagosAnt(string anio, string mes, string rfcemisor)
        {
            Complementos.Pagos.CLS_RecepcionPagosDAO DAL = new Complementos.Pagos.CLS_RecepcionPagosDAO();
            // Year, month and RFC are passed on as strings without any checks, and the table comes
            // straight from the DAO's stored-procedure call.
            return _RecepcionPagosDAO.GetStoredProcedurePagAnt(anio, mes, rfcemisor);
        }

    }


}
