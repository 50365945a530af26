/*
 * Copies parsed CFDI documents into in-memory DataSet tables. The 4.0 methods fill detail, tax,
 * third-party and related-document tables in the data field. The 3.2 and 3.3 methods fill catalog
 * tables in dataAditionals (clients, suppliers, employees, products), chosen by an origen text.
 * Each method builds rows with NewRow, fills audit columns (alta time now, current login, null
 * change fields) and adds them, so any numbering taken from Rows.Count depends on the rows already
 * present. Load_gComprobanteDet_40 creates a GUID per concept and passes it to
 * Load_ImpuestoProducto_40, so per-concept tax rows can be joined back to their detail row. Every
 * method wraps its work in a catch that rethrows a new Exception holding only the original
 * message.
 */
using System;
using System.Linq;
using System.Data;
using static LORVAVEX.EVRERA.GLOBAL;
using CFDlibSerializer.Entities.Cfd40;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
using System.Xml.Serialization;
using CFDLib.Entities.Complementos.Nomina12;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using CFDlibSerializer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region Metodos para cargar la informacion de cada concepto 4.0

        /// <summary>
        /// Adds one gComprobanteDET row per concept of a CFDI 4.0 comprobante, linked to the header
        /// through NUM_DOC = IdComprobante. For each concept it also copies the first traslado and
        /// the first retención into flat columns and sums the IVA and IEPS traslados. It then
        /// writes the full tax breakdown of that concept to ImpuestoProducto.
        /// </summary>
        private void Load_gComprobanteDet_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, int IdComprobante)
        {
            try
            {
                // Conceptos must be non-null; a null collection throws here and leaves through the
                // catch below as a plain Exception.
                foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto item in Comprobante40.Conceptos)
                {
                    // A fresh GUID per concept; its text goes into ClaveGuidDet here and into
                    // every ImpuestoProducto row of this concept, which is the only link between
                    // the two tables.
                    System.Guid ID = System.Guid.NewGuid();
                    // idDet is one past the current row count, read before this row is added: with
                    // 3 detail rows already loaded (from this or earlier comprobantes), the new
                    // concept gets 4.
                    int Numero = data.Tables["gComprobanteDET"].Rows.Count + 1;
                    DataRow newRow = data.Tables["gComprobanteDET"].NewRow();
                    newRow["idDet"] = Numero;
                    // Audit columns: CVE_BLOQ, FHA_CAMBIO and ACTUALIZADO start null, FHA_ALTA
                    // takes the local clock, and USUARIO takes the logged-in user from the global
                    // session.
                    newRow["CVE_BLOQ"] = DBNull.Value;
                    newRow["NUM_DOC"] = IdComprobante;
                    newRow["FHA_ALTA"] = DateTime.Now;
                    newRow["FHA_CAMBIO"] = DBNull.Value;
                    newRow["ACTUALIZADO"] = DBNull.Value;
                    newRow["USUARIO"] = gUsuario.Login;
                    newRow["CONT_ENC"] = 1;
                    newRow["Descripcion"] = item.Descripcion;
                    newRow["noIdentificacion"] = item.NoIdentificacion;
                    newRow["unidad"] = item.Unidad;
                    // ClaveProducto is always left null; the concept's ClaveProdServ goes into its
                    // own column on the next line.
                    newRow["ClaveProducto"] = DBNull.Value;
                    newRow["ClaveProdServ"] = item.ClaveProdServ;
                    newRow["ClaveUnidad"] = item.ClaveUnidad;
                    newRow["Cantidad"] = item.Cantidad;
                    newRow["Importe"] = item.Importe;
                    newRow["valorUnitario"] = item.ValorUnitario;
                    newRow["DescuentoConcepto"] = item.Descuento;
                    newRow["ClaveGuidDet"] = ID.ToString();
                    // importeIva starts at 0 and accumulates; importeIeps is set to 0 just before
                    // its own pass further down.
                    double importeIva = 0;
                    double importeIeps;
                    // When a concept has no Impuestos node, the flat Traslado and Retencion
                    // columns are never assigned, so they keep their column defaults. Both sums
                    // then end at 0 and are stored as null.
                    if (item.Impuestos != null)
                    {
                        // Se obtiene la primera fila del nodo Traslados si es que este tiene información 
                        if (item.Impuestos.Traslados != null && item.Impuestos.Traslados.Count > 0)
                        {
                            // Only the first traslado is flattened into the row. For a concept
                            // with an IVA and an IEPS traslado, only whichever comes first appears
                            // here, while the sums below and the ImpuestoProducto rows cover all
                            // of them.
                            CFDlibSerializer.Entities.Cfd40.ComprobanteConceptoImpuestosTraslado itemTraslado = item.Impuestos.Traslados.ElementAt(0);
                            newRow["TrasladoImpuesto"] = itemTraslado.Impuesto;
                            newRow["TrasladoTipoFactor"] = itemTraslado.TipoFactor;
                            newRow["TrasladoBase"] = itemTraslado.Base;
                            newRow["TrasladoTasaoCuota"] = itemTraslado.TasaOCuota;
                            newRow["TrasladoImporte"] = itemTraslado.Importe;
                        }
                        // Se obtiene la primera fila del nodo Retenciones si es que este tiene información 
                        if (item.Impuestos.Retenciones != null && item.Impuestos.Retenciones.Count > 0)
                        {
                            // Likewise only the first retención is kept in the flat columns; any
                            // others appear only in ImpuestoProducto.
                            CFDlibSerializer.Entities.Cfd40.ComprobanteConceptoImpuestosRetencion itemRetencion = item.Impuestos.Retenciones.ElementAt(0);
                            newRow["RetencionImpuesto"] = itemRetencion.Impuesto;
                            newRow["RetencionTipoFactor"] = itemRetencion.TipoFactor;
                            newRow["RetencionBase"] = itemRetencion.Base;
                            newRow["RetencionTasaoCuota"] = itemRetencion.TasaOCuota;
                            newRow["RetencionImporte"] = itemRetencion.Importe;
                        }

                        // Se recorren los traslados para obtener los importes de IVA y IEPS
                        if (item.Impuestos.Traslados != null)
                        {
                            // Sums every traslado whose Impuesto text is 002; for example, two IVA
                            // traslados of 16.00 and 4.50 give 20.5.
                            foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConceptoImpuestosTraslado importe in item.Impuestos.Traslados)
                            {
                                if (importe.Impuesto.ToString() == "002") // IMPUESTOS: 002 = IVA
                                    importeIva += Convert.ToDouble(importe.Importe);
                            }
                        }
                    }
                    // A zero total, whether from having no IVA traslados or from IVA importes that
                    // add up to 0, is stored as null rather than 0.
                    if (importeIva == 0)
                        newRow["IvaTraslado"] = DBNull.Value;
                    else
                        newRow["IvaTraslado"] = importeIva;

                    // **** Inicia Calculo IEPS Traslado
                    importeIeps = 0;
                    // Same pattern as the IVA sum, but for code 003; a concept whose traslados are
                    // all IVA ends at 0 and stores null.
                    if (item.Impuestos != null && item.Impuestos.Traslados != null)
                    {
                        foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConceptoImpuestosTraslado importeIEPS in item.Impuestos.Traslados)
                        {
                            if (importeIEPS.Impuesto.ToString() == "003") // IMPUESTOS: 003 = IEPS
                                importeIeps += Convert.ToDouble(importeIEPS.Importe);
                        }
                    }

                    if (importeIeps == 0)
                        newRow["IEPSTraslado"] = DBNull.Value;
                    else
                        newRow["IEPSTraslado"] = importeIeps;
                    // **** Termina Calculo IEPS Traslado

                    ///V4.0 Anexo 20 : Nuevo Campo ObjetoImp en Conceptos
                    newRow["ObjetoImp"] = item.ObjetoImp;


                    // Adds the concept row to gComprobanteDET, so the next concept reads a count
                    // one higher for its idDet.
                    newRow.Table.Rows.Add(newRow);

                    // Informacion referente a los impuestos del producto en particular
                    if (item.Impuestos != null)
                    {
                        // Load_ImpuestoProducto_40 dereferences Concepto.Impuestos without
                        // checking it, so this null guard is what keeps that call from throwing.
                        Load_ImpuestoProducto_40(item, ID.ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                // Rethrows as a new plain Exception carrying only the message; the original
                // exception type and stack trace are not passed on.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adds one ImpuestosTraslados row per comprobante-level traslado, tied to the header
        /// through IdComprobante = idMaestra. Nothing is added when the Impuestos node or its
        /// Traslados list is missing.
        /// </summary>
        private void Load_ImpuestosTraslados_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, int idMaestra)
        {
            try
            {
                if (Comprobante40.Impuestos != null && Comprobante40.Impuestos.Traslados != null)
                {
                    foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteImpuestosTraslado item in Comprobante40.Impuestos.Traslados)
                    {
                        // Numero is the count before adding, so CVE_ENC and NUM_DOC both get
                        // Numero + 1. An empty table yields 1, the next traslado gets 2, and the
                        // sequence continues across comprobantes.
                        int Numero = data.Tables["ImpuestosTraslados"].Rows.Count;
                        DataRow newRow = data.Tables["ImpuestosTraslados"].NewRow();
                        newRow["CVE_ENC"] = Numero + 1;
                        newRow["CVE_BLOQ"] = DBNull.Value;
                        newRow["NUM_DOC"] = Numero + 1;
                        newRow["FHA_ALTA"] = DateTime.Now;
                        newRow["FHA_CAMBIO"] = DBNull.Value;
                        newRow["USUARIO"] = gUsuario.Login;
                        newRow["ULTIMOUSR"] = DBNull.Value;
                        newRow["ACTUALIZADO"] = DBNull.Value;
                        // NUMDOCPADRE and BLQPADRE are fixed at 0 and CONT_ENC at 1 for every row;
                        // the link to the comprobante is carried by IdComprobante instead.
                        newRow["NUMDOCPADRE"] = 0;
                        newRow["BLQPADRE"] = 0;
                        newRow["CONT_ENC"] = 1;
                        newRow["impuesto"] = item.Impuesto;
                        newRow["tipoFactor"] = item.TipoFactor;
                        newRow["IdComprobante"] = idMaestra;
                        // TasaOCuota is stored under the column named tasa.
                        newRow["tasa"] = item.TasaOCuota;
                        newRow["importe"] = item.Importe;
                        newRow["Base"] = item.Base;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
        }

        /// <summary>
        /// Retention counterpart of Load_ImpuestosTraslados_40, with the same numbering and audit
        /// columns. It stores only impuesto and importe; tipo factor, tasa and base are not written
        /// for comprobante-level retenciones.
        /// </summary>
        private void Load_ImpuestosRetenciones_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, int idMaestra)
        {
            try
            {
                if (Comprobante40.Impuestos != null && Comprobante40.Impuestos.Retenciones != null)
                {
                    foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteImpuestosRetencion item in Comprobante40.Impuestos.Retenciones)
                    {
                        // Numbering comes from this table's own count, independent of the
                        // traslados table, so the first retención is 1 even after several
                        // traslados.
                        int Numero = data.Tables["ImpuestosRetenciones"].Rows.Count;
                        DataRow newRow = data.Tables["ImpuestosRetenciones"].NewRow();
                        newRow["CVE_ENC"] = Numero + 1;
                        newRow["CVE_BLOQ"] = DBNull.Value;
                        newRow["NUM_DOC"] = Numero + 1;
                        newRow["FHA_ALTA"] = DateTime.Now;
                        newRow["FHA_CAMBIO"] = DBNull.Value;
                        newRow["USUARIO"] = gUsuario.Login;
                        newRow["ULTIMOUSR"] = DBNull.Value;
                        newRow["ACTUALIZADO"] = DBNull.Value;
                        newRow["NUMDOCPADRE"] = 0;
                        newRow["BLQPADRE"] = 0;
                        newRow["CONT_ENC"] = 1;
                        newRow["impuesto"] = item.Impuesto;
                        newRow["IdComprobante"] = idMaestra;
                        newRow["importe"] = item.Importe;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
        }

        /// <summary>
        /// Writes every traslado and then every retención of one concept into ImpuestoProducto,
        /// tagging each row with Tipo and the concept's GUID text. Concepto.Impuestos must be
        /// non-null; the caller in this file checks that before calling.
        /// </summary>
        private void Load_ImpuestoProducto_40(CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto Concepto, string ClaveGUIDDET)
        {
            try
            {
                // Se obtiene la fila de la tabla de productos /servicios 
                if (Concepto.Impuestos.Traslados != null && Concepto.Impuestos.Traslados.Count > 0)
                {
                    foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConceptoImpuestosTraslado item in Concepto.Impuestos.Traslados)
                    {
                        // Rows.Count is read again for each row, so traslados and retenciones
                        // share one running CVE_ENC/NUM_DOC sequence across all concepts and
                        // comprobantes.
                        int Numero = data.Tables["ImpuestoProducto"].Rows.Count;
                        DataRow newRow = data.Tables["ImpuestoProducto"].NewRow();
                        newRow["CVE_ENC"] = Numero + 1;
                        newRow["CVE_BLOQ"] = DBNull.Value;
                        newRow["NUM_DOC"] = Numero + 1;
                        newRow["FHA_ALTA"] = DateTime.Now;
                        newRow["FHA_CAMBIO"] = DBNull.Value;
                        newRow["USUARIO"] = gUsuario.Login;
                        newRow["ULTIMOUSR"] = DBNull.Value;
                        newRow["ACTUALIZADO"] = DBNull.Value;
                        newRow["NUMDOCPADRE"] = 0;
                        newRow["BLQPADRE"] = 0;
                        newRow["CONT_ENC"] = 1;
                        // IdDetalle is always 0; the detail row is identified through ClaveGuidDet
                        // instead.
                        newRow["IdDetalle"] = 0;
                        // Tipo tells the two kinds apart within the shared table, as the literal
                        // Traslado or Retencion.
                        newRow["Tipo"] = "Traslado";
                        newRow["Impuesto"] = item.Impuesto;
                        newRow["TipoFactor"] = item.TipoFactor;
                        newRow["Base"] = item.Base;
                        newRow["Importe"] = item.Importe;
                        newRow["TasaOCuota"] = item.TasaOCuota;
                        newRow["ClaveGuidDet"] = ClaveGUIDDET;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
                // Se obtiene la fila de la tabla de productos /servicios 
                if (Concepto.Impuestos.Retenciones != null && Concepto.Impuestos.Retenciones.Count > 0)
                {
                    foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConceptoImpuestosRetencion item in Concepto.Impuestos.Retenciones)
                    {
                        int Numero = data.Tables["ImpuestoProducto"].Rows.Count;
                        DataRow newRow = data.Tables["ImpuestoProducto"].NewRow();
                        newRow["CVE_ENC"] = Numero + 1;
                        newRow["CVE_BLOQ"] = DBNull.Value;
                        newRow["NUM_DOC"] = Numero + 1;
                        newRow["FHA_ALTA"] = DateTime.Now;
                        newRow["FHA_CAMBIO"] = DBNull.Value;
                        newRow["USUARIO"] = gUsuario.Login;
                        newRow["ULTIMOUSR"] = DBNull.Value;
                        newRow["ACTUALIZADO"] = DBNull.Value;
                        newRow["NUMDOCPADRE"] = 0;
                        newRow["BLQPADRE"] = 0;
                        newRow["CONT_ENC"] = 1;
                        newRow["IdDetalle"] = 0;
                        newRow["Tipo"] = "Retencion";
                        newRow["Impuesto"] = item.Impuesto;
                        newRow["TipoFactor"] = item.TipoFactor;
                        newRow["Base"] = item.Base;
                        newRow["Importe"] = item.Importe;
                        newRow["TasaOCuota"] = item.TasaOCuota;
                        newRow["ClaveGuidDet"] = ClaveGUIDDET;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
        }
        /// <summary>
        /// Adds one ACuentaTerceros row for each concept that carries that node, all pointing to
        /// the same header through gMaestraID. Concepts without it are skipped, so a comprobante
        /// with five concepts where two have third-party data adds two rows.
        /// </summary>
        private void Load_ACuentaTerceros_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, int IdMaestra)
        {
            try
            {
                foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto item in Comprobante40.Conceptos)
                {
                    if (item.ACuentaTerceros != null)
                    {
                        // Uses the same count-plus-one numbering as the tax tables; the row does
                        // not record which concept it came from.
                        int Numero = data.Tables["ACuentaTerceros"].Rows.Count;
                        DataRow newRow = data.Tables["ACuentaTerceros"].NewRow();
                        newRow["CVE_ENC"] = Numero + 1;
                        newRow["CVE_BLOQ"] = DBNull.Value;
                        newRow["NUM_DOC"] = Numero + 1;
                        newRow["FHA_ALTA"] = DateTime.Now;
                        newRow["FHA_CAMBIO"] = DBNull.Value;
                        newRow["USUARIO"] = gUsuario.Login;
                        newRow["ULTIMOUSR"] = DBNull.Value;
                        newRow["ACTUALIZADO"] = DBNull.Value;
                        newRow["NUMDOCPADRE"] = 0;
                        newRow["BLQPADRE"] = 0;
                        newRow["CONT_ENC"] = 1;
                        newRow["gMaestraID"] = IdMaestra;
                        newRow["NombreACuentaTerceros"] = item.ACuentaTerceros.NombreACuentaTerceros;
                        newRow["RfcACuentaTerceros"] = item.ACuentaTerceros.RfcACuentaTerceros;
                        newRow["RegimenFiscalACuentaTerceros"] = item.ACuentaTerceros.RegimenFiscalACuentaTerceros;
                        newRow["DomicilioFiscalACuentaTerceros"] = item.ACuentaTerceros.DomicilioFiscalACuentaTerceros;
                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
        }

        /// <summary>
        /// Writes one TipoRelacionCFDI row per CfdiRelacionados group and, under it, one
        /// UUIDRelacionadoCFDI row per related UUID. Each row is stamped with the header's UUID and
        /// IdMaestra.
        /// </summary>
        private void Load_CFDIRelacionados_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, int IdMaestra)
        {
            try
            {
                // Reads the header UUID by position, so IdMaestra must be the 1-based position of
                // this comprobante's row in gMaestra; for example, IdMaestra 5 reads Rows[4]. An
                // out-of-range value throws and surfaces through the catch.
                string UUIDMaestra = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();
                // CfdiRelacionados must be non-null here. Groups that are null or have no
                // TipoRelacion are skipped, along with their UUIDs.
                foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteCfdiRelacionados item in Comprobante40.CfdiRelacionados)
                {
                    if (item != null)
                    {
                        if (item.TipoRelacion != null)
                        {
                            // Computed once per group and reused below as IdTipo, so each related
                            // UUID row points back to the group row added just before it.
                            int NumeroTipoRelacion = data.Tables["TipoRelacionCFDI"].Rows.Count + 1;
                            DataRow newRow = data.Tables["TipoRelacionCFDI"].NewRow();
                            newRow["CVE_ENC"] = NumeroTipoRelacion;
                            newRow["CVE_BLOQ"] = DBNull.Value;
                            newRow["NUM_DOC"] = NumeroTipoRelacion;
                            newRow["FHA_ALTA"] = DateTime.Now;
                            newRow["FHA_CAMBIO"] = DBNull.Value;
                            newRow["USUARIO"] = gUsuario.Login;
                            newRow["ULTIMOUSR"] = DBNull.Value;
                            newRow["ACTUALIZADO"] = DBNull.Value;
                            newRow["NUMDOCPADRE"] = 0;
                            newRow["BLQPADRE"] = 0;
                            newRow["CONT_ENC"] = 1;

                            // Strips the text Item from the relation type's string form, so a
                            // value that prints as Item04 is stored as 04.
                            newRow["Tipo"] = item.TipoRelacion.ToString().Replace("Item", string.Empty);
                            newRow["UUIDMaestra"] = UUIDMaestra;
                            newRow["IdOperacion"] = IdMaestra;
                            newRow.Table.Rows.Add(newRow);

                            // CfdiRelacionado must be non-null for every group that has a
                            // TipoRelacion; null entries inside it are skipped.
                            foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteCfdiRelacionadosCfdiRelacionado item1 in item.CfdiRelacionado)
                            {
                                if (item1 != null)
                                {
                                    int NumeroUUIDRelacionado = data.Tables["UUIDRelacionadoCFDI"].Rows.Count + 1;
                                    DataRow newRow2 = data.Tables["UUIDRelacionadoCFDI"].NewRow();
                                    newRow2["CVE_ENC"] = NumeroUUIDRelacionado;
                                    newRow2["CVE_BLOQ"] = DBNull.Value;
                                    newRow2["NUM_DOC"] = NumeroUUIDRelacionado;
                                    newRow2["FHA_ALTA"] = DateTime.Now;
                                    newRow2["FHA_CAMBIO"] = DBNull.Value;
                                    newRow2["USUARIO"] = gUsuario.Login;
                                    newRow2["ULTIMOUSR"] = DBNull.Value;
                                    newRow2["ACTUALIZADO"] = DBNull.Value;
                                    newRow2["NUMDOCPADRE"] = 0;
                                    newRow2["BLQPADRE"] = 0;
                                    newRow2["CONT_ENC"] = 1;

                                    newRow2["IdTipo"] = NumeroTipoRelacion;
                                    // Reads Tipo back from the group row at position
                                    // NumeroTipoRelacion - 1. This matches only while row
                                    // positions in TipoRelacionCFDI equal their CVE_ENC numbers,
                                    // as they do when every row is added through this
                                    // count-plus-one scheme.
                                    newRow2["TipoRelacion"] = data.Tables["TipoRelacionCFDI"].Rows[NumeroTipoRelacion - 1]["Tipo"].ToString();
                                    newRow2["UUIDMaestra"] = UUIDMaestra;
                                    newRow2["IdOperacion"] = IdMaestra;
                                    newRow2["UUIDRelacionado"] = item1.UUID;
                                    newRow2.Table.Rows.Add(newRow2);
                                }
                            }
                        }
                    }
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
        }


        #endregion

        #region Metodos para Validador E-Sistemas 3.2****************************************

        /// <summary>
        /// For the 3.2 validator, adds the receptor as one eClient row, but only when origen is
        /// exactly Clientes; any other origen adds nothing.
        /// </summary>
        private void Load_eClient_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, string origen)
        {
            try
            {
                // The comparison is ordinal and exact, so a differently cased or padded origen
                // adds no row.
                if (origen == "Clientes")
                {
                    DataRow newRow = dataAditionals.Tables["eClient"].NewRow();
                    newRow["RFC"] = Comprobante32.Receptor.rfc;// Clave del RFC del Cliente
                    newRow["RazonSocial"] = Comprobante32.Receptor.nombre;// Razon Social del cliente
                    newRow["NombreComercial"] = Comprobante32.Receptor.nombre;// Nombre comercial del cliente
                    // Domicilio is optional: when the receptor has none, every address expression
                    // evaluates to null instead of throwing, while Receptor itself must be
                    // present.
                    newRow["Calle"] = Comprobante32.Receptor.Domicilio?.calle;
                    newRow["CodigoPostal"] = Comprobante32.Receptor.Domicilio?.codigoPostal;
                    newRow["Colonia"] = Comprobante32.Receptor.Domicilio?.colonia;
                    newRow["Estado"] = Comprobante32.Receptor.Domicilio?.estado;
                    newRow["Localidad"] = Comprobante32.Receptor.Domicilio?.localidad;
                    newRow["Municipio"] = Comprobante32.Receptor.Domicilio?.municipio;
                    newRow["NoExterior"] = Comprobante32.Receptor.Domicilio?.noExterior;
                    newRow["NoInterior"] = Comprobante32.Receptor.Domicilio?.noInterior;
                    newRow["Pais"] = Comprobante32.Receptor.Domicilio?.pais;
                    newRow["Referencia"] = Comprobante32.Receptor.Domicilio?.referencia;

                    newRow.Table.Rows.Add(newRow);
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Supplier counterpart: adds the emisor and its DomicilioFiscal to eSupplier only when
        /// origen is exactly Proveedores.
        /// </summary>
        private void Load_eSupplier_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, string origen)
        {
            try
            {
                if (origen == "Proveedores")
                {
                    DataRow newRow = dataAditionals.Tables["eSupplier"].NewRow();
                    newRow["RFC"] = Comprobante32.Emisor.rfc;// Clave del RFC del Proveedor
                    newRow["RazonSocial"] = Comprobante32.Emisor.nombre;// Razon Social del proveedor
                    newRow["NombreComercial"] = Comprobante32.Emisor.nombre;// Nombre comercial del proveedor
                    // DomicilioFiscal may be absent, and the null-conditional reads then give null
                    // instead of throwing; Emisor itself must be present.
                    newRow["Calle"] = Comprobante32.Emisor.DomicilioFiscal?.calle;
                    newRow["CodigoPostal"] = Comprobante32.Emisor.DomicilioFiscal?.codigoPostal;
                    newRow["Colonia"] = Comprobante32.Emisor.DomicilioFiscal?.colonia;
                    newRow["Estado"] = Comprobante32.Emisor.DomicilioFiscal?.estado;
                    newRow["Localidad"] = Comprobante32.Emisor.DomicilioFiscal?.localidad;
                    newRow["Municipio"] = Comprobante32.Emisor.DomicilioFiscal?.municipio;
                    newRow["NoExterior"] = Comprobante32.Emisor.DomicilioFiscal?.noExterior;
                    newRow["NoInterior"] = Comprobante32.Emisor.DomicilioFiscal?.noInterior;
                    newRow["Pais"] = Comprobante32.Emisor.DomicilioFiscal?.pais;
                    newRow["Referencia"] = Comprobante32.Emisor.DomicilioFiscal?.referencia;

                    newRow.Table.Rows.Add(newRow);
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Adds one eEmployee row for a payroll receipt when origen is exactly Recibos de Nómina.
        /// It combines CFDI receptor and emisor data with the Nómina 1.2 receptor that
        /// CreateNomina12Object builds from Ds.
        /// </summary>
        private void Load_eEmployee_32(DataSet Ds, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, string origen)
        {
            try
            {
                // The literal includes the accented ó, and the comparison is exact.
                if (origen == "Recibos de Nómina")
                {
                    NominaEntity Nomina12 = CreateNomina12Object(Ds, Comprobante32);
                    // If CreateNomina12Object returns null, no employee row is added at all.
                    if (Nomina12 != null)
                    {
                        DataRow newRow = dataAditionals.Tables["eEmployee"].NewRow();
                        newRow["RFC"] = Comprobante32.Receptor.rfc;
                        newRow["Nombre"] = Comprobante32.Receptor.nombre;
                        // Without a Nómina receptor node, the row still gets RFC, name, company
                        // data and payment method, and the employee-specific columns are left
                        // unassigned.
                        if (Nomina12.Receptor != null)
                        {
                            newRow["NumEmpleado"] = Nomina12.Receptor.NumEmpleado;
                            newRow["Curp"] = Nomina12.Receptor.Curp;
                            newRow["Departamento"] = Nomina12.Receptor.Departamento;
                            newRow["Puesto"] = Nomina12.Receptor.Puesto;
                            newRow["Antiguedad"] = Nomina12.Receptor.Antigüedad;
                            newRow["NumSeguridadSocial"] = Nomina12.Receptor.NumSeguridadSocial;
                            newRow["RiesgoPuesto"] = Nomina12.Receptor.RiesgoPuesto;
                            newRow["TipoRegimen"] = Nomina12.Receptor.TipoRegimen;
                            newRow["TipoJornada"] = Nomina12.Receptor.TipoJornada;
                            newRow["TipoContrato"] = Nomina12.Receptor.TipoContrato;
                            newRow["Sindicalizado"] = Nomina12.Receptor.Sindicalizado;
                            // The start date goes through ValidDate before it is stored, unlike
                            // the other receptor fields, which are copied as they are.
                            newRow["FechaInicioRelLaboral"] = ValidDate(Nomina12.Receptor.FechaInicioRelLaboral);
                            newRow["PeriodicidadPago"] = Nomina12.Receptor.PeriodicidadPago;
                            newRow["SalarioBaseCotApor"] = Nomina12.Receptor.SalarioBaseCotApor;
                            newRow["SalarioDiarioIntegrado"] = Nomina12.Receptor.SalarioDiarioIntegrado;
                            newRow["CuentaBancaria"] = Nomina12.Receptor.CuentaBancaria;
                            newRow["Banco"] = Nomina12.Receptor.Banco;
                            newRow["ClaveEntFed"] = Nomina12.Receptor.ClaveEntFed;
                        }
                        // RFCEmpresa and RazonSocial come from the CFDI emisor, not the receptor.
                        newRow["RFCEmpresa"] = Comprobante32.Emisor.rfc;
                        newRow["RazonSocial"] = Comprobante32.Emisor.nombre;

                        newRow["MetodoDePago"] = Comprobante32.metodoDePago;
                        // Every employee row starts with EstatusMigracionZalbeno at 0.
                        newRow["EstatusMigracionZalbeno"] = 0;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Adds one eProduct row per concept of a 3.2 comprobante when origen is exactly Clientes.
        /// Concepts are not deduplicated, so the same key in several concepts or comprobantes gives
        /// several rows.
        /// </summary>
        private void Load_eProduct_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, string origen)
        {
            try
            {
                if (origen == "Clientes")
                {
                    foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto item in Comprobante32.Conceptos)
                    {
                        DataRow newRow = dataAditionals.Tables["eProduct"].NewRow();
                        // A blank or whitespace-only noIdentificacion becomes Sin Clasificar;
                        // otherwise it is trimmed, so " A-10 " is stored as A-10.
                        newRow["Clave"] = !string.IsNullOrWhiteSpace(item.noIdentificacion) ? item.noIdentificacion.Trim() : "Sin Clasificar";// Clave del Producto
                        newRow["Descripcion"] = item.descripcion;// Descripcion del Producto
                        newRow["Medida"] = item.unidad;// Unidad de medida
                        newRow["ValorUnitario"] = item.valorUnitario;// Valor unitario

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Supplier-side product catalog: one eProductSupplier row per concept when origen is
        /// Proveedores. It uses the same key rule as eProduct, and the emisor RFC and name are
        /// repeated on every row.
        /// </summary>
        private void Load_eProductSupplier_32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, string origen)
        {
            try
            {
                if (origen == "Proveedores")
                {
                    foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto item in Comprobante32.Conceptos)
                    {
                        DataRow newRow = dataAditionals.Tables["eProductSupplier"].NewRow();
                        newRow["Clave"] = !string.IsNullOrWhiteSpace(item.noIdentificacion) ? item.noIdentificacion.Trim() : "Sin Clasificar";// Clave del Producto
                        newRow["Descripcion"] = item.descripcion;// Descripcion del Producto
                        newRow["Medida"] = item.unidad;// Unidad de medida
                        newRow["ValorUnitario"] = item.valorUnitario;// Valor unitario
                        newRow["RFCProveedor"] = Comprobante32.Emisor.rfc;// RFC de origen
                        newRow["RazonSocialProveedor"] = Comprobante32.Emisor.nombre;// Razon Social

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// For payroll receipts, turns the Nómina 1.2 percepciones, horas extra, deducciones and
        /// incapacidades into eProductTrabajador rows, marked by CodigoProducto P, H, D and I.
        /// Every row uses Medida Servicio and ValorUnitario 0, so these rows record concept keys
        /// and names, not amounts.
        /// </summary>
        private void Load_eEmployeeConcept_32(DataSet Ds, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante32, string origen)
        {
            try
            {
                // Leer el nodo del complemento
                if (origen == "Recibos de Nómina")
                {
                    // A null payroll object adds no rows for this receipt.
                    NominaEntity Nomina12 = CreateNomina12Object(Ds, Comprobante32);
                    if (Nomina12 != null)
                    {
                        // Percepciones
                        if (Nomina12.Percepciones != null && Nomina12.Percepciones.Percepciones != null && Nomina12.Percepciones.Percepciones.Count > 0)
                        {
                            // Each percepción row is followed directly by the rows for its horas
                            // extra, so one percepción with two horas extra entries yields the
                            // order P, H, H.
                            foreach (PercepcionEntity item in Nomina12.Percepciones.Percepciones)
                            {
                                DataRow newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();
                                newRow["Clave"] = item.Clave;
                                newRow["Descripcion"] = item.Concepto;
                                newRow["Medida"] = "Servicio";
                                newRow["CodigoProducto"] = "P";
                                newRow["ValorUnitario"] = 0;
                                newRow.Table.Rows.Add(newRow);
                                if (item.HorasExtra != null && item.HorasExtra.Count > 0)
                                {
                                    foreach (HorasExtraEntity itemHora in item.HorasExtra)
                                    {
                                        newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();
                                        // TipoHoras fills both Clave and Descripcion of the horas
                                        // extra row.
                                        newRow["Clave"] = itemHora.TipoHoras;
                                        newRow["Descripcion"] = itemHora.TipoHoras;
                                        newRow["Medida"] = "Servicio";
                                        newRow["CodigoProducto"] = "H";
                                        newRow["ValorUnitario"] = 0;
                                        newRow.Table.Rows.Add(newRow);
                                    }
                                }

                            }
                        }
                        // Deducciones
                        if (Nomina12.Deducciones != null && Nomina12.Deducciones.Deducciones != null && Nomina12.Deducciones.Deducciones.Count > 0)
                        {
                            // Deducciones add one D row each, with no nested entries.
                            foreach (DeduccionEntity item in Nomina12.Deducciones.Deducciones)
                            {
                                DataRow newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();
                                newRow["Clave"] = item.Clave;
                                newRow["Descripcion"] = item.Concepto;
                                newRow["Medida"] = "Servicio";
                                newRow["CodigoProducto"] = "D";
                                newRow["ValorUnitario"] = 0;
                                newRow.Table.Rows.Add(newRow);
                            }
                        }
                        // Incapacidades
                        if (Nomina12.Incapacidades != null && Nomina12.Incapacidades.Count > 0)
                        {
                            foreach (IncapacidadEntity item in Nomina12.Incapacidades)
                            {
                                DataRow newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();
                                // TipoIncapacidad fills both Clave and Descripcion, as TipoHoras
                                // does for horas extra.
                                newRow["Clave"] = item.TipoIncapacidad;
                                newRow["Descripcion"] = item.TipoIncapacidad;
                                newRow["Medida"] = "Servicio";
                                newRow["CodigoProducto"] = "I";
                                newRow["ValorUnitario"] = 0;
                                newRow.Table.Rows.Add(newRow);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }


        #endregion

        #region Metodos para Validador E-Sistemas 3.3****************************************

        /// <summary>
        /// 3.3 client row: same origen rule as the 3.2 version, but no address is copied; UsoCFDI,
        /// NumRegIdTrib and ResidenciaFiscal are stored instead.
        /// </summary>
        private void Load_eClient_33(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante33, string origen)
        {
            try
            {
                if (origen == "Clientes")
                {
                    DataRow newRow = dataAditionals.Tables["eClient"].NewRow();
                    newRow["RFC"] = Comprobante33.Receptor.Rfc;// Clave del RFC del Cliente
                    newRow["RazonSocial"] = Comprobante33.Receptor.Nombre;// Razon Social del cliente
                    newRow["NombreComercial"] = Comprobante33.Receptor.Nombre;// Nombre comercial del cliente
                    newRow["UsoCFDI"] = Comprobante33.Receptor.UsoCFDI;
                    newRow["NumRegIdTrib"] = Comprobante33.Receptor.NumRegIdTrib;
                    newRow["ResidenciaFiscal"] = Comprobante33.Receptor.ResidenciaFiscal;

                    newRow.Table.Rows.Add(newRow);
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// 3.3 supplier row for origen Proveedores: no address is copied, and the emisor's
        /// RegimenFiscal is stored in the column named RegimenFiscalReceptor.
        /// </summary>
        private void Load_eSupplier_33(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante33, string origen)
        {
            try
            {
                if (origen == "Proveedores")
                {
                    DataRow newRow = dataAditionals.Tables["eSupplier"].NewRow();
                    newRow["RFC"] = Comprobante33.Emisor.Rfc;// Clave del RFC del Proveedor
                    newRow["RazonSocial"] = Comprobante33.Emisor.Nombre;// Razon Social del proveedor
                    newRow["NombreComercial"] = Comprobante33.Emisor.Nombre;// Nombre comercial del proveedor
                    newRow["RegimenFiscalReceptor"] = Comprobante33.Emisor.RegimenFiscal;

                    newRow.Table.Rows.Add(newRow);
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        #endregion
    }
}
