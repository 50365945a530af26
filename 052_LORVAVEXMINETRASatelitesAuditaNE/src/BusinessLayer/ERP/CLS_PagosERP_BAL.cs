/*
 * Business-layer facade over CLS_PagosERP_DAL for ERP payment records. It describes the "PagosERP"
 * book and its entry template, and passes saves, deletes, bulk imports, report queries and
 * stored-procedure checks to the data layer. It also runs a comparison that copies ERP payments
 * into a table on an external SQL server. Each instance owns one DAL object created in the
 * constructor, and the CallBack property reads and writes the DAL's own callback, so progress
 * events raised here and inside the DAL go to the same receiver. Most public methods wrap their
 * DAL call in try/catch and rethrow a new Exception whose message is a method label followed by
 * the original message.
 */
#region

using System;
using System.Data;
using System.Diagnostics;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Logic;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;

#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// The only state kept here is the DAL reference and the ConnectionString auto-property.
    /// Everything else is computed per call, so building fields or a book structure twice gives two
    /// independent object graphs.
    /// </summary>
    public class CLS_PagosERP_BAL
    {
        #region Variables

        /// <summary>
        /// Assigned once in the constructor and never replaced because it is readonly. Every data
        /// operation below, including the CallBack property, goes through this single object.
        /// </summary>
        private readonly CLS_PagosERP_DAL PagosERPDAL;
        /// <summary>
        /// Copied into Template.Version by GetBookStructure. Changing this string changes the
        /// version stamped on every book structure built afterwards.
        /// </summary>
        public const string TemplateVersion = "1.0.0.9";
        /// <summary>
        /// Used both as the book's Name and as the template's Description in GetBookStructure, so
        /// those two values always match.
        /// </summary>
        public const string BookName = "PagosERP";

        #endregion

        #region Constructores

        /// <summary>
        /// Only the DAL is built here; CallBack stays unassigned. A caller that wants progress
        /// events, and any call to DeletePagoByOrigen, needs CallBack set first.
        /// </summary>
        public CLS_PagosERP_BAL()
        {
            PagosERPDAL = new CLS_PagosERP_DAL();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Plain auto-property with no validation. Setting it does not touch the DAL.
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// There is no backing field in this class. The getter and setter forward to the DAL, so
        /// the value read here is always the DAL's current callback, and a null here is null there
        /// too.
        /// </summary>
        public CLS_BackgroundCallBack CallBack
        {
            get { return PagosERPDAL.CallBack; }
            set { PagosERPDAL.CallBack = value; }
        }

        #endregion

        #region Metodos Públicos

        /// <summary>
        /// Assembles the book description: a CLS_BookInfo with name, description and status New,
        /// plus a CLS_Template whose fields come from GetTemplateFields. Both are combined with the
        /// caller's assembly name into a CLS_BookStructure. Any failure while building is rethrown
        /// with the "GetBookStructure:" prefix.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                var Book = new CLS_BookInfo();

                Book.Name = BookName;
                Book.Description = "Book para registros de pagos de ERP";
                // Every structure returned by this method starts with status New; nothing here
                // reads an existing book.
                Book.Status = CLS_BookInfo.eStatus.New;
                //Fields
                var Template = new CLS_Template();
                Template.Version = TemplateVersion;
                Template.Description = BookName;
                // GetTemplateFields builds a fresh collection on each call, so each structure gets
                // its own field objects, and editing one does not affect another.
                Template.Fields = GetTemplateFields();

                //Structure del libro
                return new CLS_BookStructure(AssemblyName, Book, "Book", Template);
            }
            catch (Exception ex)
            {
                // Only the message is carried over. The new Exception has no inner exception, so
                // the original type and stack trace are not attached.
                throw new Exception(string.Format("GetBookStructure: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds the entry layout one field at a time. Every field uses section 'E', Coord_X 5 and
        /// ActualizaChecka true, and most are 112 wide. Coord_Y steps down the form in rows of
        /// about 21 units (Version at 5, RFCEmisor at 26, OrigenComprobante at 47), and TabIndex
        /// mostly grows by 4 (0, 4, 8, 12). A field inserted between two others needs both values
        /// chosen to fit those sequences. FieldType is one of TEXTO, FECHA, NUMERO or SINO.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFields()
        {
            // Fields are appended in exactly the order they are written below, and the collection
            // is returned as is, with no sorting by TabIndex or Coord_Y.
            var Fields = new CLS_Template_Field_Collection();

            var Field = new CLS_Template_Fields();
            // Convert.ToChar on a one-character string yields that character, here 'E'. A string
            // of any other length would throw FormatException, and null would throw
            // ArgumentNullException.
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "Version";
            Field.Description = "Versión";
            Field.Coord_X = 5;
            Field.Coord_Y = 5;
            Field.Length = 10;
            Field.Width = 112;
            Field.TabIndex = 0;
            Field.Length = 20;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            // The same local variable is reused, but a new CLS_Template_Fields is created before
            // each block. The fields already added to the collection are therefore not changed by
            // the assignments that follow.
            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "RFCEmisor";
            Field.Description = "RFC Emisor";
            Field.Coord_X = 5;
            // 26 = 5 + 21, the usual row step from the Version field above.
            Field.Coord_Y = 26;
            Field.Length = 15;
            Field.Width = 112;
            Field.TabIndex = 4;
            Field.Length = 20;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "OrigenComprobante";
            Field.Description = "Origen del Comprobante";
            Field.Length = 20;
            Field.Width = 112;
            Field.Coord_X = 5;
            Field.Coord_Y = 47;
            Field.TabIndex = 8;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            // No Length is assigned to this field, so its value is whatever CLS_Template_Fields
            // starts with.
            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "TipoComprobante";
            Field.Description = "Tipo de Comprobante";
            Field.Coord_X = 5;
            Field.Coord_Y = 68;
            Field.Width = 112;
            Field.TabIndex = 12;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            // The template calls this NoDocumentoPago, while the external table built by
            // StrutureTableExternal names its payment document column IdDocumentoPago.
            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "NoDocumentoPago";
            Field.Description = "No. Documento de Pago";
            Field.Coord_X = 5;
            Field.Coord_Y = 89;
            Field.Width = 112;
            Field.TabIndex = 16;
            Field.Length = 50;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "SeriePago";
            Field.Description = "Serie [Pago]";
            Field.Coord_X = 5;
            Field.Coord_Y = 110;
            Field.Width = 112;
            Field.TabIndex = 20;
            Field.Length = 50;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "FolioPago";
            Field.Description = "Folio [Pago]";
            Field.Coord_X = 5;
            // Worked step: 110 for SeriePago plus 21 gives 131 here, and 131 + 21 gives 152 for
            // UUIDPago.
            Field.Coord_Y = 131;
            Field.Length = 50;
            Field.Width = 112;
            Field.ActualizaChecka = true;
            Field.TabIndex = 24;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "UUIDPago";
            Field.Description = "UUID de Pago";
            Field.Coord_X = 5;
            Field.Coord_Y = 152;
            Field.Width = 112;
            Field.TabIndex = 28;
            Field.Length = 50;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            // Like TipoComprobante, this field leaves Length at the class's initial value.
            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "ClaveProveedor";
            Field.Description = "Clave [Proveedor]";
            Field.Coord_X = 5;
            Field.Coord_Y = 173;
            Field.Width = 112;
            Field.TabIndex = 32;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "RFCProveedor";
            Field.Description = "RFC Proveedor";
            Field.Coord_X = 5;
            Field.Coord_Y = 194;
            Field.Width = 112;
            Field.TabIndex = 36;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "RazonSocialProveedor";
            Field.Description = "Razon Social del Proveedor";
            Field.Coord_X = 5;
            Field.Coord_Y = 215;
            Field.Width = 112;
            // 500 matches the nvarchar(500) RazonSocialProveedor column of the external table.
            Field.Length = 500;
            Field.TabIndex = 40;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            // First date field. Its Coord_Y of 238 is 23 below the previous 215, a wider gap than
            // the usual 21, and the next field moves another 24 to 262.
            Field.FieldType = "FECHA";
            Field.FieldName = "FechaPago";
            Field.Description = "Fecha de Pago";
            Field.Coord_X = 5;
            Field.Coord_Y = 238;
            Field.Width = 112;
            Field.TabIndex = 44;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "FormaPago";
            Field.Description = "Forma de Pago";
            Field.Coord_X = 5;
            Field.Coord_Y = 262;
            Field.Width = 112;
            Field.TabIndex = 48;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "Moneda";
            Field.Description = "Moneda";
            Field.Coord_X = 5;
            Field.Coord_Y = 283;
            Field.Width = 112;
            Field.TabIndex = 52;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            // NUMERO field; the external table stores TipoCambio as a float.
            Field.FieldType = "NUMERO";
            Field.FieldName = "TipoCambio";
            Field.Description = "Tipo de Cambio";
            Field.Coord_X = 5;
            Field.Coord_Y = 304;
            Field.Width = 112;
            Field.TabIndex = 56;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "NUMERO";
            Field.FieldName = "MontoPago";
            Field.Description = "Monto de Pago";
            Field.Coord_X = 5;
            Field.Coord_Y = 325;
            Field.Width = 112;
            Field.TabIndex = 60;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "FECHA";
            Field.FieldName = "FechaRegistro";
            Field.Description = "Fecha de Registro";
            Field.Coord_X = 5;
            // 348 = 325 + 23, the same wider step used after the earlier numeric field.
            Field.Coord_Y = 348;
            Field.Width = 112;
            Field.TabIndex = 64;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "SerieFactura";
            Field.Description = "Serie [Factura]";
            Field.Coord_X = 5;
            Field.Coord_Y = 371;
            Field.Width = 112;
            Field.TabIndex = 68;
            Field.Length = 50;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "FolioFactura";
            Field.Description = "Folio [Factura]";
            Field.Coord_X = 5;
            Field.Length = 50;
            Field.Coord_Y = 392;
            Field.Width = 112;
            Field.TabIndex = 72;
            Field.Length = 50;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "UUIDFactura";
            Field.Description = "UUID [Factura]";
            Field.Coord_X = 5;
            Field.Length = 50;
            Field.Coord_Y = 413;
            Field.Width = 112;
            Field.TabIndex = 76;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "FECHA";
            Field.FieldName = "FechaFacturacion";
            Field.Description = "Fecha de Facturación";
            Field.Coord_X = 5;
            Field.Coord_Y = 434;
            Field.Width = 112;
            Field.TabIndex = 80;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "MonedaDR";
            Field.Description = "Moneda DR";
            Field.Coord_X = 5;
            Field.Length = 30;
            Field.Coord_Y = 455;
            Field.Width = 112;
            Field.TabIndex = 84;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            // Entered as TEXTO here. The comparison method converts it to double when copying to
            // the external table and uses 1 when the source value is empty.
            Field.FieldName = "TipoCambioDR";
            Field.Description = "Tipo de Cambio DR";
            Field.Coord_X = 5;
            Field.Coord_Y = 476;
            Field.Width = 112;
            Field.TabIndex = 88;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            // Entered as TEXTO. The comparison converts it with Convert.ToInt64 and writes 0 when
            // it is empty.
            Field.FieldName = "Parcialidad";
            Field.Description = "Parcialidad";
            Field.Coord_X = 5;
            Field.Coord_Y = 497;
            Field.Width = 112;
            Field.TabIndex = 92;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "NUMERO";
            // NUMERO field; the comparison always writes 0 for this column rather than reading the
            // source value.
            Field.FieldName = "ImporteFactura";
            Field.Description = "Importe Factura";
            Field.Coord_X = 5;
            Field.Coord_Y = 518;
            Field.Width = 112;
            Field.TabIndex = 96;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "NUMERO";
            Field.FieldName = "ImportePagado";
            Field.Description = "Importe Pagado";
            Field.Coord_X = 5;
            Field.Coord_Y = 539;
            Field.Width = 112;
            Field.TabIndex = 100;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "NUMERO";
            Field.FieldName = "SaldoFactura";
            Field.Description = "Saldo Factura";
            Field.Coord_X = 5;
            Field.Coord_Y = 560;
            Field.Width = 112;
            Field.TabIndex = 104;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "Departamento";
            Field.Description = "Departamento";
            Field.Coord_X = 5;
            Field.Coord_Y = 581;
            Field.Width = 112;
            Field.TabIndex = 108;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "ReferenciaERP";
            Field.Description = "Referencia ERP";
            Field.Coord_X = 5;
            Field.Coord_Y = 602;
            Field.Width = 112;
            Field.TabIndex = 112;
            // The longest single-line field in the template at 1000 characters.
            Field.Length = 1000;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            // SINO is the only yes/no field type in this template.
            Field.FieldType = "SINO";
            Field.FieldName = "HasError";
            Field.Description = "El registro se subio con errores?";
            Field.Coord_X = 5;
            Field.Coord_Y = 624;
            Field.Width = 112;
            Field.TabIndex = 116;
            Field.ActualizaChecka = true;
            Fields.Add(Field);
            
            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "MetodoPago";
            Field.Description = "Metodo de Pago";
            Field.Coord_X = 5;
            Field.Coord_Y = 645;
            Field.Width = 112;
            Field.TabIndex = 120;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            Field.FieldName = "Comentarios";
            Field.Description = "Comentarios";
            Field.Coord_X = 5;
            Field.Coord_Y = 667;
            // The only multi-line field. It is also the only one wider than 112 (500) and allows
            // 2000 characters; its Coord_Y of 667 is 22 below MetodoPago.
            Field.MultiLine = true;
            Field.Width = 500;
            Field.Length = 2000;
            Field.TabIndex = 120;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            Field = new CLS_Template_Fields();
            Field.SectionType = Convert.ToChar("E");
            Field.FieldType = "TEXTO";
            // Last field in the collection, one 21-unit row below Comentarios (667 + 21 = 688).
            Field.FieldName = "ObjetoImpDR";
            Field.Description = "Objeto Impuesto";
            Field.Coord_X = 5;
            Field.Coord_Y = 688;
            Field.Width = 112;
            Field.Length = 50;
            Field.TabIndex = 124;
            Field.ActualizaChecka = true;
            Fields.Add(Field);

            // Returned without caching; each call rebuilds every field.
            return Fields;
        }

        /// <summary>
        /// Picks the DAL operation from Id: 0 means a new record and goes to Insert, and any other
        /// value goes to Update. The returned int is whatever that DAL call returns. A null
        /// argument reaches the throw below, which this method's own catch rewraps, so the caller
        /// sees "Save: No recibí el parámetro correcto...".
        /// </summary>
        public int Save(CLS_PagosERPInfo PagosERPInfo)
        {
            try
            {
                if (PagosERPInfo != null)
                {
                    int resp;
                    // Id is the only field inspected here. Other properties are not validated
                    // before they reach the DAL.
                    if (PagosERPInfo.Id == 0)
                        resp = PagosERPDAL.Insert(PagosERPInfo);
                    else
                        resp = PagosERPDAL.Update(PagosERPInfo);
                    return resp;
                }
                // Reached only when PagosERPInfo is null. This exception is caught by the catch
                // just below and wrapped a second time.
                throw new Exception("No recibí el parámetro correcto para guardar los datos.");
            }
            catch (Exception ex)
            {
                // Only ex.Message survives. The original exception type and stack trace are not
                // attached to the new Exception.
                throw new Exception(string.Format("Save: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Passes DoctoPago straight to the DAL without checking for null or empty and returns the
        /// DAL's int result.
        /// </summary>
        public int DeletePagoByDoctoPago(string DoctoPago)
        {
            try
            {
                return PagosERPDAL.DeletePagoByDoctoPago(DoctoPago);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Sends progress events in a fixed order: BEGIN, then SHOWSPLASH with "Eliminando Pagos",
        /// then the delete, then FINISHED with "Pagos Eliminados". If CallBack is null, the first
        /// FireEvent throws NullReferenceException and nothing is deleted. If the delete throws,
        /// FINISHED is never sent, so the receiver sees an opening splash with no closing event,
        /// and the error arrives wrapped.
        /// </summary>
        public void DeletePagoByOrigen(string DoctoPago, string Origen)
        {
            try
            {
                //BEGIN EVENT:
                CallBack.FireEvent(new CLS_BackgroundResponseInfo {StepCustom = "BEGIN"});
                //Start:
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {StepCustom = "SHOWSPLASH", MssgGral = "Eliminando Pagos"});

                //Borramos los pagos por documento y origen
                PagosERPDAL.DeletePagoByOrigen(DoctoPago, Origen);

                // Sent only after the DAL delete returns without throwing.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {StepCustom = "FINISHED", MssgGral = "Pagos Eliminados"});
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Looks a record up by its numeric Id through the DAL; what comes back for a missing Id is
        /// decided there.
        /// </summary>
        public CLS_PagosERPInfo GetEntityObject(long Id)
        {
            try
            {
                return PagosERPDAL.GetEntityObject(Id);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Overload that turns an already loaded DataRow into an entity by delegating the mapping
        /// to the DAL.
        /// </summary>
        public CLS_PagosERPInfo GetEntityObject(DataRow Row)
        {
            try
            {
                return PagosERPDAL.GetEntityObject(Row);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the DAL's int result unchanged; failures get the "VaciarTemp:" prefix.
        /// </summary>
        public int VaciarTemp()
        {
            try
            {
                return PagosERPDAL.VaciarTemp();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VaciarTemp: {0}", ex.Message));
            }
        }

        /// <summary>
        /// The date bounds, type and RFC are passed as strings, and their format is interpreted by
        /// the DAL. This report returns a DataSet, while the other report methods below return a
        /// single DataTable.
        /// </summary>
        public DataSet CargarReporte(string inicio, string final, string tipo, string RFC)
        {
            try
            {
                return PagosERPDAL.CargarReporte(inicio, final, tipo, RFC);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarReporte: {0}", ex.Message));
            }
        }

        /// <summary>
        /// The connection text comes in as the Conexion parameter on each call, not from this
        /// class's ConnectionString property.
        /// </summary>
        public DataTable CargarReporteEjecutivo(string inicio, string final, string Conexion, string OrigenSAT)
        {
            try
            {
                return PagosERPDAL.CargarReporteEjecutivo(inicio, final, Conexion, OrigenSAT);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarReporteEjecutivo:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Parameter order differs from CargarReporteEjecutivo: the connection comes first, then
        /// the year, then OrigenSAT.
        /// </summary>
        public DataTable CargarReporteAnualResumido(string Conexion, string anio, string OrigenSAT)
        {
            try
            {
                return PagosERPDAL.CargarReporteAnualResumido(Conexion, anio, OrigenSAT);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarReporteEjecutivo:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Date-range report with only two string bounds; their format is left to the DAL.
        /// </summary>
        public DataTable CargarReportePagos(string inicio, string final)
        {
            try
            {
                return PagosERPDAL.CargarReportePagos(inicio, final);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarReportePagos:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Same two-string date range as CargarReportePagos, passed to a different DAL query.
        /// </summary>
        public DataTable CargarPagosSAT(string inicio, string final)
        {
            try
            {
                return PagosERPDAL.CargarPagosSAT(inicio, final);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarReportePagos:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Each Verify method below forwards to a DAL method with a matching name and returns
        /// nothing. A failure reaches the caller as a plain Exception with a prefixed message.
        /// </summary>
        public void VerifyDefaultStored()
        {
            try
            {
                PagosERPDAL.VerifyDefaultStored();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyDefaultStored: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Delegates with no arguments, so whatever the check needs must already be configured on
        /// the DAL.
        /// </summary>
        public void VerifyStoredProcedureComparativa()
        {
            try
            {
                PagosERPDAL.VerifyStoredProcedureComparativa();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyStoredProcedureComparativa: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same pattern as the other Verify calls: no arguments, no return value, and failures
        /// rewrapped.
        /// </summary>
        public void VerifyStoredProcedurePagosSAT()
        {
            try
            {
                PagosERPDAL.VerifyStoredProcedurePagosSAT();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyStoredProcedureComparativa: {0}", ex.Message));
            }
        }

        /// <summary>
        /// No-argument delegation; the outcome is visible only through an exception.
        /// </summary>
        public void VerifyStoredProcedurePagosERPNoEmitidos()
        {
            try
            {
                PagosERPDAL.VerifyStoredProcedurePagosERPNoEmitidos();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyStoredProcedureComparativa: {0}", ex.Message));
            }
        }

        /// <summary>
        /// The DAL method called here has "ERP" in its name, which the public name leaves out.
        /// </summary>
        public void VerifyStoredProcedureFacturasNoEmitidosComplementarios()
        {
            try
            {
                PagosERPDAL.VerifyStoredProcedureFacturasERPNoEmitidosComplementarios();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyStoredProcedureFacturasNoEmitidosComplementarios: {0}", ex.Message));
            }
        }

        /// <summary>
        /// No-argument delegation with the same wrapping as the other checks.
        /// </summary>
        public void VerifyStoredProcedureResumidoAnualPagos()
        {
            try
            {
                PagosERPDAL.VerifyStoredProcedureResumidoAnualPagos();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyStoredProcedureResumidoAnualPagos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Last of the no-argument Verify calls; it follows the same rewrap pattern.
        /// </summary>
        public void VerifyStoredProcedureERPPagosEjecutivo()
        {
            try
            {
                PagosERPDAL.VerifyStoredProcedureERPPagosEjecutivo();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyStoredProcedureERPPagosEjecutivo: {0}", ex.Message));
            }
        }

        /// <summary>
        /// The three string arguments go to the DAL in the same order, and the DataTable comes back
        /// unchanged.
        /// </summary>
        public DataTable CargarReportePagosNoTimbrados(string FechaInicio, string FechaFin, string Tipo)
        {
            try
            {
                return PagosERPDAL.CargarReportePagosNoTimbrados(FechaInicio, FechaFin, Tipo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarReportePagosNoTimbrados: {0}", ex.Message));
            }
        }

        /// <summary>
        ///     Importa una tabla de pagos desde la BD del ERP con la estructura de la tabla de Auditanet
        /// </summary>
        /// <param name="TablaTemporal"></param>
        /// <param name="tipo"></param>
        /// <returns></returns>
        public int ImportBulkERP(DataTable TablaTemporal, string tipo)
        {
            // Null or empty input returns 0 without calling the DAL, so a caller cannot tell an
            // empty input apart from a DAL result of 0.
            try
            {
                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                    return PagosERPDAL.ImportBulkERP(TablaTemporal, tipo);
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ImportBulkERP: {0}", ex.Message));
            }
        }

        public bool ExistsRegister(string tipo)
        {
            PagosERPDAL.ExistsRegister(tipo);
            return false;
        }

        /// <summary>
        ///     Toma una tabla en formato de Excel para los pagos
        ///     Convertirla en datatable e ingresarla a la tabla temporal
        ///     Aplica para la conversión con SQL
        /// </summary>
        /// <param name="TablaTemporal"></param>
        /// <param name="tipo"></param>
        /// <returns></returns>
        public int ImportBulkERPOfSQL(DataTable TablaTemporal, string tipo)
        {
            // Same guard as ImportBulkERP: null or zero rows returns 0, and only a table with rows
            // reaches the DAL.
            try
            {
                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                    return PagosERPDAL.ImportBulkERPOfSQL(TablaTemporal, tipo);
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ImportBulkERP: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Unlike most methods here, the bare throw rethrows the original exception with its type
        /// and stack trace intact.
        /// </summary>
        public void VerifySelectProject(string ProjectId)
        {
            try
            {
                PagosERPDAL.VerifySelectProject(ProjectId);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Compares ERP payments against an external SQL server and appends the payments not yet
        /// known there to dbPagosERPenSAT. It reads the server settings from XML, loads the local
        /// ERP rows, and loads the external table's rows that carry a UUIDPago. It creates the
        /// destination table if needed, filters the ERP rows by UUIDFactura against three sources,
        /// and bulk-inserts the survivors in one call at the end.
        /// </summary>
        public void compareERPPaymentTableWithExternalERPTable(string RFC)
        {
            try
            {
                // The numbered Information entries (1, 3 to 9) go to the Application log under
                // source "AuditaNEt", so a log reader can see how far a run got before an Error
                // entry.
                CLS_EventLog.WriteToEventLog($"1: compareERPPaymentTableWithExternalERPTable", "AuditaNEt", EventLogEntryType.Information, "Application");

                //(1).- Obtenemos los datos de la conexión de la bd con la que se comprara
                //generaremos la cadena de conexión y el nombre de la tabla de comparación
                var fileName = "ExternalServerConfigPagos.xml";
                // DataSet.ReadXml with a relative file name resolves it against the process's
                // current directory. A missing or malformed file throws, and the outer catch logs
                // and rewraps that error.
                var dt = new DataSet();
                dt.ReadXml(fileName);

                // These defaults stay in place when the XML has no usable ServerConfig row. In
                // that case the empty connection string and table name are passed to the calls
                // that follow as they are.
                var connectionString = string.Empty;
                var externalTableName = string.Empty;
                string dbExternalName = "dato";
                // Only the first ServerConfig row is read, even if the file holds several.
                if (dt.Tables.Count > 0 && dt.Tables["ServerConfig"].Rows.Count >= 1)
                {
                    // Each setting is stored encrypted in the XML and is decrypted separately with
                    // CLS_Encryption before use.
                    var server = CLS_Encryption.Decrypt(dt.Tables["ServerConfig"].Rows[0]["Server"].ToString());
                    var user = CLS_Encryption.Decrypt(dt.Tables["ServerConfig"].Rows[0]["UserName"].ToString());
                    var password = CLS_Encryption.Decrypt(dt.Tables["ServerConfig"].Rows[0]["Password"].ToString());
                    dbExternalName = CLS_Encryption.Decrypt(dt.Tables["ServerConfig"].Rows[0]["DataBaseName"].ToString());
                    // With decrypted values S, U, P and D this produces
                    // "server=S;uid=U;pwd=P;database=D", a SQL Server style string that logs in
                    // with a user name and password.
                    connectionString = string.Format("server={0};uid={1};pwd={2};database={3}", server, user, password, dbExternalName);
                    externalTableName = CLS_Encryption.Decrypt(dt.Tables["ServerConfig"].Rows[0]["TableName"].ToString());
                }

                //(2).- Obtenemos la tabla de pagosERP resultado del punto (1)
                var dtERPRecords = PagosERPDAL.getPagosERPSoloAuditaNET();


                //(3).- Obtenemos la tabla de pagosERP ya almacenada en la base de datos externa
                //(3.3).- Obtenemos la tabla de pagosERP en base a la conexión y tabla del ERP
                DataTable dtERPAnterior = new DataTable();
                // This inner try gives failures while reading the external table their own wrap.
                // The outer catch wraps them again, so the final message carries the method label
                // twice.
                try
                {
                    dtERPAnterior = PagosERPDAL.getPagosERPPorTablaExterna(externalTableName, connectionString);

                    // DataTable.Select with this filter keeps the rows whose UUIDPago is neither
                    // NULL nor an empty string, and returns them as a DataRow array.
                    var dtwithUUID = dtERPAnterior.Select("UUIDPago IS NOT NULL AND UUIDPago <> '' ");

                    // CopyToDataTable throws InvalidOperationException on an empty array, so the
                    // empty case builds a bare DataTable instead.
                    if (dtwithUUID.Length > 0)
                    {
                        dtERPAnterior = dtwithUUID.CopyToDataTable();
                    }
                    else
                    {
                        // This replacement has no columns at all. That is why the loop checks
                        // Rows.Count before filtering on UUIDFactura: Select naming a column the
                        // table lacks would throw.
                        dtERPAnterior = new DataTable();
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception(string.Format("compareERPPaymentTableWithExternalERPTable: {0}", ex.Message));
                }

                CLS_EventLog.WriteToEventLog($"3: Opteniendo Complementod de pago de Tabla EXterna", "AuditaNEt", EventLogEntryType.Information, "Application");

                //(3.4).- Creamos la estructura de la tabla de los pagosERPsAT
                if (!SqlHelper.TableExists("dbPagosERPenSAT", connectionString))
                {
                    // Runs the CREATE TABLE text only when TableExists reports dbPagosERPenSAT
                    // missing, so repeated runs keep appending to the same table.
                    SqlHelper.ExecuteNonQuery(this.StrutureTableExternal().ToString(), connectionString);
                }

                // (3.5).- Hay que Iterar cada uno de los pagos ERP de AuditaNET de la base de datos externa
                // (5.0).- Obtenemos a nivel tabla los pagoserp que coinciden con los datatable pagosERAnterior - dataTablePorComparar
                //(5.1).- Creamos una nueva tabla de pagosERP con la estructura de la BD princiapl
                CLS_EventLog.WriteToEventLog($"4: VERIFICAR SI EXISTE UNA TABLA", "AuditaNEt", EventLogEntryType.Information, "Application");
                // "WHERE 1=0" returns no rows but the full column schema, so NewRow below produces
                // rows with the destination's column names and types.
                DataTable dtERPNoEncontrado = SqlHelper.ExecuteDatatable("SELECT * FROM dbPagosERPenSAT WHERE 1=0 ", connectionString, 0);

                CLS_EventLog.WriteToEventLog($"5:Obtenemos la estructura de la tabla", "AuditaNEt", EventLogEntryType.Information, "Application");

                // The same DAL query runs twice with different table names, dbPagosERP here and
                // dbPagosERPenSAT next, both against the external connection and filtered by the
                // caller's RFC.
                var dtSATNoEnTablaExterna = PagosERPDAL.getPagosERPSATYNoEnTablaExterna("dbPagosERP", RFC, connectionString);


                CLS_EventLog.WriteToEventLog($"6:consulta a tabla pagos", "AuditaNEt", EventLogEntryType.Information, "Application");

                var dtSATSATNoEnTablaExterna = PagosERPDAL.getPagosERPSATYNoEnTablaExterna("dbPagosERPenSAT", RFC, connectionString);

                CLS_EventLog.WriteToEventLog($"7:consulta a tabla pagosSAT", "AuditaNEt", EventLogEntryType.Information, "Application");

                // Each ERP row is tested by its UUIDFactura against three tables in turn. A match
                // among the external rows that have a UUIDPago, or in the dbPagosERPenSAT result,
                // skips the row before anything is built. A match in the dbPagosERP result builds
                // a row but never adds it. Only rows found in none of the three are copied.
                CLS_EventLog.WriteToEventLog($"8:Iteramos los Pagos del ERP para encontrarlo en AuditaNet", "AuditaNEt", EventLogEntryType.Information, "Application");
                //(5.3).- Si los pagos del ERP no se enceuntran en los pagos generados en base a la tabla a comparar se ingresa a la tabla de pagosERP No encontrados
                foreach (DataRow drPagosERP in dtERPRecords.Rows)
                {

                    // 1.- Si la tabla de los pagosErp obtenida de la BD Externa Contenia registros seleccionado por esta linea
                    // Por lo tanto este registro no hay que incorporarlo en la tabla no encontrada
                    if (dtERPAnterior.Rows.Count > 0 && dtERPAnterior.Select(string.Format("UUIDFactura = '{0}'", drPagosERP["UUIDFactura"].ToString())).Length > 0)

                        continue;


                    // 2.- Si estuvo en la tabla de pagosERPsAT por lo tanto ya no hay que hacer nada


                    if (dtSATSATNoEnTablaExterna.Select(string.Format("UUIDFactura = '{0}'", drPagosERP["UUIDFactura"].ToString())).Length > 0)
                        continue;

                    // NewRow creates a detached row that only has the table's schema. When the
                    // check below fails, the row is never added and is simply dropped.
                    var drPagosERPNoEncontrado = dtERPNoEncontrado.NewRow();

                    // Worked case: an ERP row with UUIDFactura A that is absent from the filtered
                    // external rows and from the dbPagosERPenSAT result reaches this point. It is
                    // added only if A is also missing from the dbPagosERP result.
                    if (dtSATNoEnTablaExterna.Select(string.Format("UUIDFactura = '{0}'", drPagosERP["UUIDFactura"].ToString())).Length == 0)

                    {
                        // Text columns are copied with ToString, which turns a DBNull source value
                        // into an empty string.
                        drPagosERPNoEncontrado["Version"] = drPagosERP["Version"].ToString();
                        drPagosERPNoEncontrado["RFCEmisor"] = drPagosERP["RFCEmisor"].ToString();
                        drPagosERPNoEncontrado["OrigenComprobante"] = drPagosERP["OrigenComprobante"].ToString();
                        drPagosERPNoEncontrado["TipoComprobante"] = drPagosERP["TipoComprobante"].ToString();
                        drPagosERPNoEncontrado["IdDocumentoPago"] = drPagosERP["IdDocumentoPago"].ToString();
                        drPagosERPNoEncontrado["SeriePago"] = drPagosERP["SeriePago"].ToString();
                        drPagosERPNoEncontrado["FolioPago"] = drPagosERP["FolioPago"].ToString();
                        drPagosERPNoEncontrado["UUIDPago"] = drPagosERP["UUIDPago"].ToString();
                        drPagosERPNoEncontrado["ClaveProveedor"] = drPagosERP["ClaveProveedor"].ToString();
                        drPagosERPNoEncontrado["RFCProveedor"] = drPagosERP["RFCProveedor"].ToString();
                        drPagosERPNoEncontrado["RazonSocialProveedor"] = drPagosERP["RazonSocialProveedor"].ToString();
                        drPagosERPNoEncontrado["FechaPago"] = drPagosERP["FechaPago"].ToString();
                        drPagosERPNoEncontrado["FormaPago"] = drPagosERP["FormaPago"].ToString();
                        drPagosERPNoEncontrado["Moneda"] = drPagosERP["Moneda"].ToString();
                        drPagosERPNoEncontrado["TipoCambio"] = drPagosERP["TipoCambio"].ToString();
                        // This conversion sits outside any inner try. A DBNull or non-numeric
                        // MontoPago throws here, ends the whole method before the bulk insert, and
                        // leaves nothing from this run written.
                        drPagosERPNoEncontrado["MontoPago"] = Convert.ToDouble(drPagosERP["MontoPago"]);
                        drPagosERPNoEncontrado["SerieFactura"] = drPagosERP["SerieFactura"].ToString();
                        drPagosERPNoEncontrado["FolioFactura"] = drPagosERP["FolioFactura"].ToString();
                        drPagosERPNoEncontrado["UUIDFactura"] = drPagosERP["UUIDFactura"].ToString();
                        // Convert.ToDateTime throws InvalidCastException on DBNull, so a row
                        // without FechaFacturacion also ends the run through the outer catch.
                        drPagosERPNoEncontrado["FechaFacturacion"] = Convert.ToDateTime(drPagosERP["FechaFacturacion"]);
                        drPagosERPNoEncontrado["MonedaDR"] = drPagosERP["MonedaDR"].ToString();
                        //Nuevo registro para evitar errores en la importación
                        if (String.IsNullOrEmpty(drPagosERP["TipoCambioDR"].ToString()))
                        {
                            // An empty source rate becomes 1, so the NOT NULL TipoCambioDR column
                            // always receives a value.
                            drPagosERPNoEncontrado["TipoCambioDR"] = 1;
                        }
                        else
                        {
                            drPagosERPNoEncontrado["TipoCambioDR"] = Convert.ToDouble(drPagosERP["TipoCambioDR"]);
                        }


                        if (string.IsNullOrEmpty(drPagosERP["Parcialidad"].ToString()))
                        {
                            // An empty Parcialidad becomes 0, and any other value must convert as
                            // a whole number or the run stops.
                            drPagosERPNoEncontrado["Parcialidad"] = 0;
                        }
                        else
                        {

                            drPagosERPNoEncontrado["Parcialidad"] = Convert.ToInt64(drPagosERP["Parcialidad"]);
                        }

                        // Always 0; the source's ImporteFactura is not read.
                        drPagosERPNoEncontrado["ImporteFactura"] = 0;
                        //Nuevo registro para evitar errores en la importación
                        try
                        {
                            // Both conversions share one try. If ImportePagado fails to convert,
                            // SaldoFactura is not set either, and the exception is silently
                            // discarded.
                            if (String.IsNullOrEmpty(drPagosERP["ImportePagado"].ToString()))
                            {
                                drPagosERPNoEncontrado["ImportePagado"] = 0;
                            }
                            else
                            {
                                drPagosERPNoEncontrado["ImportePagado"] = Convert.ToDouble(drPagosERP["ImportePagado"]);
                            }

                            if (String.IsNullOrEmpty(drPagosERP["SaldoFactura"].ToString()))
                            {
                                drPagosERPNoEncontrado["SaldoFactura"] = 0;
                            }
                            else
                            {
                                drPagosERPNoEncontrado["SaldoFactura"] = Convert.ToDouble(drPagosERP["SaldoFactura"]);
                            }
                        }
                        catch (Exception)
                        {

                        }

                        drPagosERPNoEncontrado["Departamento"] = drPagosERP["Departamento"].ToString();
                        drPagosERPNoEncontrado["ReferenciaERP"] = drPagosERP["ReferenciaERP"].ToString();
                        drPagosERPNoEncontrado["MetodoPago"] = drPagosERP["MetodoPago"].ToString();
                        // The destination column is Observaciones, read from the source column
                        // with the same name, whereas the template's free-text field is called
                        // Comentarios.
                        drPagosERPNoEncontrado["Observaciones"] = drPagosERP["Observaciones"].ToString();
                        //Nuevo registro para evitar errores en la importación
                        try
                        {
                            // Convert.ToInt32 maps true and false to 1 and 0 and accepts numeric
                            // values. The result goes into the bit column Procesado.
                            drPagosERPNoEncontrado["Procesado"] = Convert.ToInt32(drPagosERP["Procesado"]);
                        }
                        catch (Exception)
                        {
                            // Procesado is NOT NULL in the destination, so an unreadable value becomes 0.
                            drPagosERPNoEncontrado["Procesado"] = 0;
                        }
                        drPagosERPNoEncontrado["SeriePago"] = drPagosERP["SeriePago"].ToString();
                        drPagosERPNoEncontrado["FolioPago"] = drPagosERP["FolioPago"].ToString();
                        drPagosERPNoEncontrado["UUIDPago"] = drPagosERP["UUIDPago"].ToString();
                        drPagosERPNoEncontrado["RFCProveedor"] = drPagosERP["RFCProveedor"].ToString();
                        drPagosERPNoEncontrado["RazonSocialProveedor"] = drPagosERP["RazonSocialProveedor"].ToString();
                        //Nuevo registro para evitar errores en la importación
                        try
                        {
                            // FechaPago and MontoPago are set again with typed conversions. If one
                            // of them throws, the error is discarded and the value assigned
                            // earlier in this block stays in the row.
                            drPagosERPNoEncontrado["FechaPago"] = Convert.ToDateTime(drPagosERP["FechaPago"]);
                            drPagosERPNoEncontrado["MontoPago"] = Convert.ToDouble(drPagosERP["MontoPago"]);

                        }
                        catch (Exception)
                        {

                        }
                        drPagosERPNoEncontrado["UUIDFactura"] = drPagosERP["UUIDFactura"].ToString();
                        // Rows accumulate only in memory. Nothing reaches the external server
                        // until the single bulk insert after the loop.
                        dtERPNoEncontrado.Rows.Add(drPagosERPNoEncontrado);

                    }

                }

                // After this entry the whole dtERPNoEncontrado table is handed to
                // insertBulkExterna for dbPagosERPenSAT in one call, even when no row passed the
                // filters.
                CLS_EventLog.WriteToEventLog($"9:Proceso de importacion ", "AuditaNEt", EventLogEntryType.Information, "Application");

                // Almacenamos el bulkCopy
                PagosERPDAL.insertBulkExterna("dbPagosERPenSAT", dtERPNoEncontrado, connectionString);
            }
            catch (Exception ex)
            {
                // The message is written to the Application log as an Error before the rethrow.
                // Messages coming from the inner catch therefore already include the method label
                // once.
                CLS_EventLog.WriteToEventLog($"{ex.Message}", "AuditaNEt", EventLogEntryType.Error, "Application");
                // Callers see only a plain Exception with this prefix; the original exception is
                // not attached.
                throw new Exception(string.Format("compareERPPaymentTableWithExternalERPTable: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the CREATE TABLE text for dbPagosERPenSAT as a StringBuilder. The comparison
        /// calls ToString and runs it only after TableExists reports the table missing, since the
        /// statement has no existence check of its own.
        /// </summary>
        public StringBuilder StrutureTableExternal()
        {
            var sqlcreate = new StringBuilder();

            sqlcreate.AppendLine("CREATE TABLE dbPagosERPenSAT ( ");
            // Identity column: the server assigns Id, and the rows built by the comparison leave
            // it unset.
            sqlcreate.AppendLine("  Id bigint not null identity(1,1) primary key, ");
            // The NOT NULL columns are Version, RFCEmisor, OrigenComprobante, TipoComprobante,
            // IdDocumentoPago, RFCProveedor, FechaPago, Moneda, TipoCambio, MontoPago, MonedaDR,
            // TipoCambioDR, ImportePagado and Procesado. Each needs a value in every inserted row,
            // which is why the comparison substitutes 1 or 0 for some empty sources.
            sqlcreate.AppendLine("  [Version] nvarchar(10) not null, ");
            sqlcreate.AppendLine("  RFCEmisor nvarchar(20) not null, ");
            sqlcreate.AppendLine("  OrigenComprobante nvarchar(10) not null, ");
            sqlcreate.AppendLine("  TipoComprobante nvarchar(10) not null, ");
            sqlcreate.AppendLine("  IdDocumentoPago nvarchar(50) not null, ");
            sqlcreate.AppendLine("  SeriePago nvarchar(50) null, ");
            sqlcreate.AppendLine("  FolioPago nvarchar(50) null, ");
            sqlcreate.AppendLine("  UUIDPago nvarchar(50) null, ");
            sqlcreate.AppendLine("  ClaveProveedor nvarchar(50) null, ");
            sqlcreate.AppendLine("  RFCProveedor nvarchar(50) not null, ");
            // 500 characters, matching the template Length for RazonSocialProveedor.
            sqlcreate.AppendLine("  [RazonSocialProveedor] nvarchar(500) null, ");
            sqlcreate.AppendLine("  FechaPago datetime not null, ");
            sqlcreate.AppendLine("  FormaPago nvarchar(20) null, ");
            sqlcreate.AppendLine("  Moneda nvarchar(20) not null, ");
            sqlcreate.AppendLine("  TipoCambio float not null, ");
            sqlcreate.AppendLine("  MontoPago float not null, ");
            sqlcreate.AppendLine("  FechaRegistro datetime null, ");
            sqlcreate.AppendLine("  SerieFactura nvarchar(50) null, ");
            sqlcreate.AppendLine("  FolioFactura nvarchar(50) null, ");
            sqlcreate.AppendLine("  UUIDFactura nvarchar(50) null, ");
            sqlcreate.AppendLine("  FechaFacturacion datetime null, ");
            sqlcreate.AppendLine("  MonedaDR nvarchar(20) not null, ");
            sqlcreate.AppendLine("  TipoCambioDR float not null, ");
            // Stored as int on the server, while the comparison converts the source value with
            // Convert.ToInt64.
            sqlcreate.AppendLine("  Parcialidad int null, ");
            sqlcreate.AppendLine("  ImporteFactura float null, ");
            sqlcreate.AppendLine("  ImportePagado float not null, ");
            sqlcreate.AppendLine("  SaldoFactura float null, ");
            sqlcreate.AppendLine("  Departamento nvarchar(50) null, ");
            sqlcreate.AppendLine("  ReferenciaERP nvarchar(50) null, ");
            sqlcreate.AppendLine("  MetodoPago nvarchar(10) null, ");
            sqlcreate.AppendLine("  Observaciones nvarchar(500) null, ");
            // Last column, so it has no trailing comma. A column added after it needs a comma
            // here.
            sqlcreate.AppendLine("  Procesado bit not null");
            sqlcreate.AppendLine(") ");


            return sqlcreate;
        }

        /// <summary>
        /// Builds an in-memory table with the same column names as dbPagosERPenSAT minus Id, in the
        /// same order. Columns added without a type default to string in DataTable.
        /// </summary>
        public DataTable dtPruebaColumnas()
        {
            DataTable dt = new DataTable();

            dt.Columns.Add("Version");
            dt.Columns.Add("RFCEmisor");
            dt.Columns.Add("OrigenComprobante");
            dt.Columns.Add("TipoComprobante");
            dt.Columns.Add("IdDocumentoPago");
            dt.Columns.Add("SeriePago");
            dt.Columns.Add("FolioPago");
            dt.Columns.Add("UUIDPago");
            dt.Columns.Add("ClaveProveedor");
            dt.Columns.Add("RFCProveedor");
            dt.Columns.Add("RazonSocialProveedor");
            dt.Columns.Add("FechaPago");
            dt.Columns.Add("FormaPago");
            dt.Columns.Add("Moneda");
            // Only the rate and amount columns get typed double. The rest, including FechaPago,
            // Parcialidad and Procesado, stay string columns.
            dt.Columns.Add("TipoCambio", typeof(double));
            dt.Columns.Add("MontoPago", typeof(double));
            dt.Columns.Add("FechaRegistro");
            dt.Columns.Add("SerieFactura");
            dt.Columns.Add("FolioFactura");
            dt.Columns.Add("UUIDFactura");
            dt.Columns.Add("FechaFacturacion");
            dt.Columns.Add("MonedaDR");
            dt.Columns.Add("TipoCambioDR", typeof(double));
            dt.Columns.Add("Parcialidad");
            dt.Columns.Add("ImporteFactura", typeof(double));
            dt.Columns.Add("ImportePagado", typeof(double));
            dt.Columns.Add("SaldoFactura", typeof(double));
            dt.Columns.Add("Departamento");
            dt.Columns.Add("ReferenciaERP");
            dt.Columns.Add("MetodoPago");
            dt.Columns.Add("Observaciones");
            // Procesado is a string column here, unlike the bit column in the external table.
            dt.Columns.Add("Procesado");

            return dt;


        }

        #endregion
    }
}
