using System;
using LIB_AUDITA = LORVAVEX.MINETRA.Satelites.AuditaNET.Core;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// Business logic for ERP Payments entity
    /// </summary>
    public class CLS_PagosERP_BAL
    {
        /// <summary>
        /// TemplateVersion
        /// </summary>
        public const string TemplateVersion = "1.0.0.0";

        /// <summary>
        /// BookName
        /// </summary>
        public const string BookName = "PagosERP";

        /// <summary>
        /// Created once in the constructor and used by every data method; no method replaces it.
        /// </summary>
        private LIB_AUDITA.DataLayer.ERP.CLS_PagosERP_DAL PagosERPDAL;

        /// <summary>
        /// ConnectionString
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Ctor
        /// </summary>
        public CLS_PagosERP_BAL()
        {
            // The DAL object exists before any other method can run, which is why none of them
            // checks it for null.
            PagosERPDAL = new LIB_AUDITA.DataLayer.ERP.CLS_PagosERP_DAL();
        }

        /// <summary>
        /// Metodo auxiliar para generar la estructura del libro
        /// </summary>
        /// <param name="AssemblyName"></param>
        /// <returns></returns>
        public CoreFoundation.eBook.BusinessLayer.CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                #region INFORMACION GENERAL

                // The book info and the template are created fresh on each call, so every caller
                // receives its own structure.
                CoreFoundation.eBook.EntityObjects.CLS_BookInfo BookInfo = new CoreFoundation.eBook.EntityObjects.CLS_BookInfo();
                BookInfo.Name = BookName;
                BookInfo.Description = "Book para registros de pagos de ERP";
                BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Enabled;

                CoreFoundation.eBook.BusinessLayer.CLS_Template Template = new CoreFoundation.eBook.BusinessLayer.CLS_Template();
                Template.Version = TemplateVersion;
                Template.Description = BookName;

                #endregion INFORMACION GENERAL

                // The fields come from GetTemplateFields, so a change to the layout there shows up
                // in every structure built afterwards.
                Template.Fields = GetTemplateFields();

                return new CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, "Book", Template);

            }
            catch(Exception ex)
            {
                // Any failure, including one raised while building the fields, surfaces as
                // "GetBookStructure: <original message>", and only the message text is carried
                // over.
                throw new Exception(String.Format("GetBookStructure: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Metodo de aoyo para llenar los campos
        /// </summary>
        /// <returns></returns>
        public CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection GetTemplateFields()
        {
            CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection Fields;

            // Fields are appended in display order. All of them sit at Coord_X 5 with Width 112,
            // Coord_Y grows down the column (mostly by 21, e.g. 5, 26, 47), and TabIndex rises by
            // 4 from 0 to 112, which gives 29 fields. A field inserted between two others needs
            // its own Coord_Y and TabIndex, and the fields after it must be shifted, to keep that
            // order.
            Fields = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection();
            // One variable is reused, but a new CLS_Template_Fields is created for each field
            // before it is filled in and added.
            CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields TemplateField;

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            // char.Parse("E") yields 'E', and every field of this book uses it. 'E' is also the
            // section type that VerifyFieldsComercioExterior filters on before calling
            // EnsureField.
            TemplateField.SectionType = char.Parse("E");
            // FieldType takes one of three strings in this book. FechaPago, FechaRegistro and
            // FechaFacturacion are "FECHA"; TipoCambio, MontoPago, ImporteFactura, ImportePagado
            // and SaldoFactura are "NUMERO"; all the others are "TEXTO".
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "Version";
            TemplateField.Description = "Versión";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 5;
            TemplateField.Length = 10;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 0;
            TemplateField.Length = 20; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "RFCEmisor";
            TemplateField.Description = "RFC Emisor";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 26;
            TemplateField.Length = 15;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 4;
            TemplateField.Length = 20; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "OrigenComprobante";
            TemplateField.Description = "Origen del Comprobante";
            TemplateField.Length = 20;
            TemplateField.Width = 112;
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 47;
            TemplateField.TabIndex = 8; Fields.Add(TemplateField);

            // TipoComprobante sets no Length. Neither do ClaveProveedor, RFCProveedor, FormaPago,
            // Moneda, TipoCambioDR, Parcialidad, Departamento or any FECHA or NUMERO field, so
            // they keep the length CLS_Template_Fields starts with.
            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "TipoComprobante";
            TemplateField.Description = "Tipo de Comprobante";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 68;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 12; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            // NoDocumentoPago is also the key Save uses to tell a new payment from an existing
            // one.
            TemplateField.FieldName = "NoDocumentoPago";
            TemplateField.Description = "No. Documento de Pago";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 89;
            TemplateField.Length = 10;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 16;
            TemplateField.Length = 30; 
            Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "SeriePago";
            TemplateField.Description = "Serie [Pago]";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 110;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 20;
            TemplateField.Length = 30; 
            Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "FolioPago";
            TemplateField.Description = "Folio [Pago]";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 131;
            TemplateField.Length = 45;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 24; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "UUIDPago";
            TemplateField.Description = "UUID de Pago";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 152;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 28;
            // This field's Length is set once, to 36.
            TemplateField.Length = 36; 
            Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "ClaveProveedor";
            TemplateField.Description = "Clave [Proveedor]";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 173;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 32; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "RFCProveedor";
            TemplateField.Description = "RFC Proveedor";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 194;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 36; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "RazonSocialProveedor";
            TemplateField.Description = "Razon Social del Proveedor";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 215;
            TemplateField.Width = 112;
            // At 500, RazonSocialProveedor is the second-longest field, after ReferenciaERP at
            // 1000.
            TemplateField.Length = 500;
            TemplateField.TabIndex = 40; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "FECHA";
            TemplateField.FieldName = "FechaPago";
            TemplateField.Description = "Fecha de Pago";
            TemplateField.Coord_X = 5;
            // The spacing widens here. FechaPago sits 23 below the previous field instead of 21,
            // and FormaPago sits 24 below FechaPago; FechaRegistro and SerieFactura are each 23
            // below the field before them.
            TemplateField.Coord_Y = 238;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 44; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "FormaPago";
            TemplateField.Description = "Forma de Pago";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 262;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 48; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "Moneda";
            TemplateField.Description = "Moneda";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 283;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 52; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "TipoCambio";
            TemplateField.Description = "Tipo de Cambio";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 304;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 56; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "MontoPago";
            TemplateField.Description = "Monto de Pago";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 325;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 60; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "FECHA";
            TemplateField.FieldName = "FechaRegistro";
            TemplateField.Description = "Fecha de Registro";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 348;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 64; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "SerieFactura";
            TemplateField.Description = "Serie [Factura]";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 371;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 68; 
            TemplateField.Length = 30; 
            Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "FolioFactura";
            TemplateField.Description = "Folio [Factura]";
            TemplateField.Coord_X = 5;
            TemplateField.Length = 10;
            TemplateField.Coord_Y = 392;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 72; 
            TemplateField.Length = 45; 
            Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "UUIDFactura";
            TemplateField.Description = "UUID [Factura]";
            TemplateField.Coord_X = 5;
            // 36 is the length of a UUID in its standard hyphenated text form (32 hex digits plus
            // 4 hyphens), the same length UUIDPago uses.
            TemplateField.Length = 36;
            TemplateField.Coord_Y = 413;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 76; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "FECHA";
            TemplateField.FieldName = "FechaFacturacion";
            TemplateField.Description = "Fecha de Facturación";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 434;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 80; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "MonedaDR";
            TemplateField.Description = "Moneda DR";
            TemplateField.Coord_X = 5;
            TemplateField.Length = 30;
            TemplateField.Coord_Y = 455;
            TemplateField.Width = 112;            
            TemplateField.TabIndex = 84; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "TipoCambioDR";
            TemplateField.Description = "Tipo de Cambio DR";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 476;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 88; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "Parcialidad";
            TemplateField.Description = "Parcialidad";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 497;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 92; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "ImporteFactura";
            TemplateField.Description = "Importe Factura";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 518;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 96; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "ImportePagado";
            TemplateField.Description = "Importe Pagado";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 539;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 100; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "SaldoFactura";
            TemplateField.Description = "Saldo Factura";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 560;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 104; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "Departamento";
            TemplateField.Description = "Departamento";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 581;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 108; Fields.Add(TemplateField);

            TemplateField = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            TemplateField.SectionType = char.Parse("E");
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "ReferenciaERP";
            TemplateField.Description = "Referencia ERP";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 602;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 112;
            // ReferenciaERP is the last field, at TabIndex 112 and Coord_Y 602, and the longest,
            // at 1000.
            TemplateField.Length = 1000;
            Fields.Add(TemplateField);

            // The collection is created inside this call, so each call returns a separate
            // collection.
            return Fields;
        }

        /// <summary>
        /// Guardar, nuevo o edición
        /// </summary>
        /// <param name="PagosERPInfo"></param>
        /// <returns></returns>
        public int Save(LIB_AUDITA.EntityObjects.ERP.CLS_PagosERPInfo PagosERPInfo)
        {
            try
            {
                // A null argument throws below and is caught by this method's own handler. The
                // caller therefore sees "Save: No recibí el parámetro correcto para guardar los
                // datos."
                if(PagosERPInfo != null)
                {
                    // insert
                    PagosERPInfo.Id = PagosERPDAL.FindIdByDoctoPago(PagosERPInfo.NoDocumentoPago);
                    if(PagosERPInfo.Id == 0)
                    {
                        // The integer result from Insert or Update is returned unchanged.
                        return PagosERPDAL.Insert(PagosERPInfo);
                    }
                    // update
                    else
                    {
                        return PagosERPDAL.Update(PagosERPInfo);
                    }
                }
                else
                {
                    throw new Exception("No recibí el parámetro correcto para guardar los datos.");
                }
            }
            catch(Exception ex)
            {
                // Wraps any failure, the null case included, as "Save: <message>".
                throw new Exception(String.Format("Save: {0}",ex.Message));
            }
        }

        /// <summary>
        /// Obtener objeto de la clase
        /// </summary>
        /// <param name="Id"></param>
        /// <returns></returns>
        public LIB_AUDITA.EntityObjects.ERP.CLS_PagosERPInfo GetEntityObject(Int64 Id)
        {
            try
            {
                // The Id is passed straight through; the two overloads differ only in what they
                // hand to the DAL.
                return PagosERPDAL.GetEntityObject(Id);
            }
            catch(Exception ex)
            {
                // Both overloads use the same "GetEntityObject:" prefix, so the message alone does
                // not tell which overload failed.
                throw new Exception(String.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtener objeto de la clase
        /// </summary>
        /// <param name="Row"></param>
        /// <returns></returns>
        public LIB_AUDITA.EntityObjects.ERP.CLS_PagosERPInfo GetEntityObject(System.Data.DataRow Row)
        {
            try
            {
                return PagosERPDAL.GetEntityObject(Row);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Metodo para vaciar la informacion de la tabla temporal
        /// </summary>
        /// <returns></returns>
        public int VaciarTemp()
        {
            try
            {
                // The DAL's integer result is returned unchanged.
                return PagosERPDAL.VaciarTemp();
            }
            catch(Exception ex)
            {
                throw new Exception(String.Format("VaciarTemp: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Metodo para cargar la informacion del reporte
        /// </summary>
        /// <returns></returns>
        public System.Data.DataTable CargarReporte(string inicio, string final, string tipo)
        {
            try
            {
                // The start, end and type values are passed on as the strings received, with no
                // parsing or checks at this layer.
                return PagosERPDAL.CargarReporte(inicio, final, tipo);
            }
            catch(Exception ex)
            {
                throw new Exception(String.Format("CargarReporte: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Metodo auxiliar para el despliegue default del stored procedure
        /// </summary>
        public void VerifyDefaultStored()
        {
            try
            {
                // All the work is done by the DAL. This layer only puts the method name in front
                // of any error message.
                PagosERPDAL.VerifyDefaultStored();
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("VerifyDefaultStored: {0}", ex.Message));
            }
        }
    }
}
