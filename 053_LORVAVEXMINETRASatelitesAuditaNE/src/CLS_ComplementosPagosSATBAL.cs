/*
 * Business logic for the SAT payment complements. It extends CLS_ComplementosPagosBAL and supplies
 * fixed book names and field-name sets for seven books: header, payment, related document, taxes,
 * withholding, transfer and totals. Its operations are passed to a CLS_ComplementosPagosSATDAL.
 * The constructor creates two separate DAL instances: one goes to the base's _ComplementoPagosDAL,
 * the other to m_ComplementosPagosSATDAL. Every method in this class and the CallBack property use
 * only the second one. AlterFieldsPagos runs the column updates of the payment books in a fixed
 * order. GetBookStructure7 builds the totals book structure from a fixed list of twelve columns.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using System;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{

    /// <summary>
    /// Clase: CLS_ComplementosPagosSATBAL
    /// Comentario: Clase de lógica de negocios para los complementos de pago de SAT
    /// </summary>
    public partial class CLS_ComplementosPagosSATBAL : CLS_ComplementosPagosBAL
    {
        #region Atributos y propiedades

        /// <summary>
        /// DAL used by every method of this class and by CallBack. It is a different instance from
        /// the base's _ComplementoPagosDAL, so a callback set here is not set on that one.
        /// </summary>
        private CLS_ComplementosPagosSATDAL m_ComplementosPagosSATDAL = null;
        /// <summary>
        /// DAO that runs the previous-payments report query for GetRepSubPagosAnt.
        /// </summary>
        private CLS_RecepcionPagosDAO _RecepcionPagosDAO = new CLS_RecepcionPagosDAO();
        /// <summary>
        /// Field-name sets returned by FieldName to FieldName7. Each is created once per BAL
        /// instance, and the same object is returned on every get.
        /// </summary>
        private CLS_ComplementosPagosSATFieldsName fieldNames = new CLS_ComplementosPagosSATFieldsName();
        private CLS_PagoSATFieldsName fieldNames2 = new CLS_PagoSATFieldsName();
        private CLS_DoctoRelacionadoSATFieldsName fieldNames3 = new CLS_DoctoRelacionadoSATFieldsName();
        private CLS_ImpuestosSATFieldsName fieldNames4 = new CLS_ImpuestosSATFieldsName();
        private CLS_RetencionSATFieldsName fieldNames5 = new CLS_RetencionSATFieldsName();
        private CLS_TrasladoSATFieldsName fieldNames6 = new CLS_TrasladoSATFieldsName();
        private CLS_PagosTotalesSATFieldsName fieldNames7 = new CLS_PagosTotalesSATFieldsName();



        #endregion Atributos y propiedades

        #region Constructores

        /// <summary>
        /// Constructor por default
        /// </summary>
        public CLS_ComplementosPagosSATBAL():base()
        {
            // The base gets its own new DAL object, not the one kept in m_ComplementosPagosSATDAL.
            this._ComplementoPagosDAL = new CLS_ComplementosPagosSATDAL();
            m_ComplementosPagosSATDAL = new CLS_ComplementosPagosSATDAL();
        }

        #endregion Constructores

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

        public override string BookName6
        {
            get
            {
                return "ComplementosPagosTrasladoSAT";
            }
        }

        public override string BookName7
        {
            get
            {
                return "ComplementosPagosTotalesSAT";
            }
        }

        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo.FieldNames FieldName
        {
            get
            {
                return this.fieldNames;
            }
        }

        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago.FieldNames FieldName2
        {
            get
            {
                return this.fieldNames2;
            }
        }

        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado.FieldNames FieldName3
        {
            get
            {
                return this.fieldNames3;
            }
        }

        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos.FieldNames FieldName4
        {
            get
            {
                return this.fieldNames4;
            }
        }

        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion.FieldNames FieldName5
        {
            get
            {
                return this.fieldNames5;
            }
        }

        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado.FieldNames FieldName6
        {
            get
            {
                return this.fieldNames6;
            }
        }

        public override LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_PagosTotales.FieldNames FieldName7
        {
            get
            {
                return this.fieldNames7;
            }
        }

        /// <summary>
        /// Module name taken from the program's resources. GetBookStructure7 uses it as the book's
        /// ModuleName.
        /// </summary>
        public override string Modulo
        {
            get
            {
                return Resources.ProgramName;
            }
        }

        /// <summary>
        /// Propiedad de CallBack para el componente multitask
        /// </summary>
        public PROCNASA.BackgroundTask.CLS_BackgroundCallBack CallBack
        {

            // Both accessors go straight to m_ComplementosPagosSATDAL. A callback set here is seen
            // only by that DAL, not by the base's DAL.
            get { return this.m_ComplementosPagosSATDAL.CallBack; }
            set { this.m_ComplementosPagosSATDAL.CallBack = value; }
        }



        #region Metodos

        /// <summary>
        /// All filters arrive as strings and are handed unchanged to the field _RecepcionPagosDAO's
        /// stored procedure call.
        /// </summary>
        public DataTable GetRepSubPagosAnt(string anio, string mes, string rfcemisor, string porfechapago, string vercancelados)
        {
            CLS_RecepcionPagosDAO recepcionPagosDAO = new CLS_RecepcionPagosDAO();
            return this._RecepcionPagosDAO.GetStoredProcedurePagAnt(anio, mes, rfcemisor, porfechapago, vercancelados);
        }

        /// <summary>
        /// Actualiza los datos sobre el complemento de pago, existentes en guardata.
        /// </summary>
        /// <param name="dt"></param>
        public void actualizarComplementosPago(DataTable dt)
        {
            this.m_ComplementosPagosSATDAL.actualizarComplementosPago(dt);
        }

        /// <summary>
        /// Obtiene los XMLs basandose en el año y mes selecionado.
        /// </summary>
        /// <param name="Year"></param>
        /// <param name="Month"></param>
        /// <param name="Origin"></param>
        /// <returns></returns>
        public DataTable GetXMLs(int Year, int Month, string Origin, string UUIDSAT)
        {
            try
            {
                // A non-blank UUID takes precedence, and Year, Month and Origin are then ignored.
                // A UUID of only spaces counts as blank and falls through to the period query.
                if (!string.IsNullOrWhiteSpace(UUIDSAT))
                {
                    return this.m_ComplementosPagosSATDAL.GetXMLSinPagos(UUIDSAT);
                }
                return this.m_ComplementosPagosSATDAL.GetXMLSinPagos(Year, Month, Origin);
            }
            catch (Exception ex)
            {
                // Only the inner message is kept, prefixed with "GetXMLs: ". The original
                // exception type and stack trace do not reach the caller.
                throw new Exception(string.Format("GetXMLs: {0}", ex.Message));
            }
        }

        public void AlterTipoFactorANDTasaOCuota()
        {
            this.m_ComplementosPagosSATDAL.AlterTipoFactorANDTasaOCuota();
        }

        public void CheckFieldsPagosPagosSAT()
        {
            this.m_ComplementosPagosSATDAL.CheckFieldsPagosPagosSAT();
        }
        public void CheckFieldsDoctoRelacionadoSAT()
        {
            this.m_ComplementosPagosSATDAL.CheckFieldsDoctoRelacionadoSAT();
        }
        public void CheckFieldsPagosRetencionSAT()
        {
            this.m_ComplementosPagosSATDAL.CheckFieldsPagosRetencionSAT();
        }
        public void CheckFieldsPagosTrasladoSAT()
        {
            this.m_ComplementosPagosSATDAL.CheckFieldsPagosTrasladoSAT();
        }
        #endregion

        /// <summary>
        /// Brings the SAT payments books' columns up to date: the tax type and rate as text (exempt values) and the
        /// additional columns of the payments, related documents, withholdings and transfers.
        /// </summary>
        public void AlterFieldsPagos()
        {
            // The five calls run in this order with no try block, so an exception in one stops the
            // ones after it.
            AlterTipoFactorANDTasaOCuota();
            CheckFieldsPagosPagosSAT();
            CheckFieldsDoctoRelacionadoSAT();
            CheckFieldsPagosRetencionSAT();
            CheckFieldsPagosTrasladoSAT();
        }

        /// <summary>
        /// The structure of the SAT payments' totals book (BookName7) with the totals columns the loader fills
        /// (CLS_LoaderDataSet, table ComplementosPagosTotales).
        /// </summary>
        public LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure GetBookStructure7(string AssemblyName)
        {
            // The order of this array sets each field's position in the template.
            string[] columns = { "TotalRetencionesIVA", "TotalRetencionesISR", "TotalRetencionesIEPS", "TotalTrasladosBaseIVA16", "TotalTrasladosImpuestoIVA16", "TotalTrasladosBaseIVA8", "TotalTrasladosImpuestoIVA8", "TotalTrasladosBaseIVA0", "TotalTrasladosImpuestoIVA0", "TotalTrasladosBaseIVAExento", "MontoTotalPagos", "OperacionId" };
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection fields = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection();
            // Coord_Y is taken from the count before the add, so fields stack 20 units apart. The
            // first is at Y=20, the second at 40 and the twelfth (OperacionId) at 240. Every field
            // gets the same X, width and length.
            foreach (string column in columns)
                fields.Add(new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields { Coord_X = 5, Coord_Y = 20 * (fields.Count + 1), Description = column, FieldName = column, FieldType = "", Length = 50, Letter = string.Empty, SectionType = 'E', TabIndex = 1, Width = 112, Documentation = column });
            // BookName7 is used as both Name and Description, and Modulo ties the book to this
            // program.
            var book = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo { Description = BookName7, IsForModule = true, Name = BookName7, ModuleName = Modulo };
            // The template carries the base's _Version and the same description as the book.
            return new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, book, "", new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template { Description = BookName7, Fields = fields, Version = _Version });
        }
    }

}
