/*
 * Loads one version 3.3 CFDI into the in-memory DataSet held in data, one table group at a time,
 * and undoes a partial load when a step fails. Load_gMaestra_33All calls the loaders in a fixed
 * order and raises a Nivel counter after each one. If a step throws, it passes that counter to
 * RemoveRowTablesBulk, which removes the rows the finished steps wrote before the error is
 * rethrown; those rows are keyed by the document's gMaestra NUM_DOC, its voucher header number or
 * its UUID. The addenda, grocery voucher and fuel account loaders read the raw XML a second time.
 * They number their rows from the table's current row count and copy the UUID from the gMaestra
 * row at position NUM_DOC minus one.
 */
using GuardataCore.Guardata.QueryObject;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.Generico;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.Generico.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.Generico.ImpuestosLocales;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT.Opinion32D;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT.Opinion33D;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Exceptions;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.CLS_00033;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Ehouse;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DesignByContract;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.Generico.CFDI;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.Generico.CFDI.ComplementoPago;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.Generico.SEFE;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT.Opinion40D;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.MasterData;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.Generico.Nomina;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.MasterData;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT.Opinion40D.Concentrado;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT.Opinion40D.OpinionDeCumplimiento;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT.Opinion40D.OpinionDePoliticasDeControl;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT.Opinion40D.OpinionDeRevision;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT.Opinion40D.SeccionDeBalanceGeneral;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SAT.Opinion40D.SeccionDeEstadosFinancieros;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Entities.SEFE14;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region Loaders

        #region 33

        /// <summary>
        /// Carga en memoria la informacion encontrada dentro del XML
        /// </summary>
        /// <param name="dataSetXml">DataSet que guarda la estructura de la base de datos</param>
        /// <param name="cfdi33">Comprobante de la version 3.3, se tendra que deserealizar con la libreria de CFDIlib.Core.3.3</param>
        /// <param name="xmlcadena">Cadena que contiene todo el archivo(XML)</param>
        private void Load_gMaestra_33All(DataSet dataSetXml, CFDlibSerializer.Entities.Cfd33.Comprobante cfdi33, string xmlcadena, string xmlPath)
        {
            // These are declared outside the try so the catch block can hand them to the cleanup;
            // if the first loader throws before assigning them, the cleanup receives zeros.
            int num_doc = 0, id_comprobante = 0, Nivel = 0;

            try
            {

                num_doc = 0;
                id_comprobante = 0;
                Nivel = 0;

                //Carga en la base de datos la informacion referente al sello e informacion adicional al comprobante
                num_doc = Load_gMaestra_33(cfdi33, dataSetXml, xmlcadena);
                //Carga en base en el tipo de relacion del cfdi
                Nivel = 1;

                //Carga el numero de documento y el cfdi de relacion.
                Load_CFDIRelacionados_33(cfdi33, num_doc);
                // Nivel holds the last step that finished, and the block for level N in
                // RemoveRowTablesBulk undoes the step that set Nivel to N. Example: if
                // Load_gComprobanteEnc_33 throws, Nivel is still 2, so the cleanup reads the
                // gMaestra UUID and removes only the related-CFDI rows.
                Nivel = 2;

                //Carga en la base la informacion encontrada en Comprobante
                id_comprobante = Load_gComprobanteEnc_33(cfdi33, dataSetXml, num_doc);
                // The header written by the step above is removed only by cleanup blocks that need
                // remove set, and the catch below leaves remove false. The header therefore stays
                // after a failure unless Nivel had reached 10, where the nested pass over matching
                // gMaestra rows removes it with remove set.
                Nivel = 3;

                //Carga en la base la informacion dentro de las lineas de informacion o Conceptos
                Load_gComprobanteDet_33(cfdi33, id_comprobante);
                // Concept rows are keyed by id_comprobante, the voucher header number, not by
                // num_doc; the cleanup at level 4 uses the same key.
                Nivel = 4;

                //Carga los impuestos que se encuentran dentro del comprobante, tanto el padre como los hijos
                LoadImpuestos33(cfdi33, num_doc);
                Nivel = 5;

                //Carga la información de tipo Addenda 
                Load_Addenda_32_33_40(xmlPath, num_doc);
                Nivel = 6;

                //Carga la información de tipo Vales de despensa
                Load_ValesDeDespensa_32_33_40(xmlPath, num_doc);
                Nivel = 7;

                //Carga la informacion de complementos de comercio exterior
                Load_ComplementosComercioExterior_33(cfdi33, num_doc);
                Nivel = 8;

                //Carga informacion de tipo Estado de cuenta de combustible
                Load_EstadoDeCuentaCombustible_33_40(num_doc);
                Nivel = 9;

                //Carga los complementos de pago
                Load_ComplementosPagos_33(cfdi33, num_doc, id_comprobante);
                Nivel = 10;

                //Carga los recibos todoterreno
                Load_gRecibos_32_33_40(xmlPath, null, cfdi33, null, num_doc, id_comprobante, dataSetXml);
                Nivel = 11;

                //Inicia con la carga de impuestos locales
                LoadImpuestoLocales(cfdi33.Complemento.Any,num_doc);
                // The level goes from 11 straight to 13. A failure while registering clients,
                // suppliers and so on makes the cleanup remove the local-tax rows and the
                // ACuentaTerceros rows too, besides the payment and receipt rows.
                Nivel = 13;

                // Origen is read from the last gMaestra row rather than looked up by num_doc, so
                // it is right only while this document's row is the last one in that table.
                string Origin = data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["Origen"].ToString();

                //Comienza el proceso de alta dentro del sistema de acuerdo a la configuracion
                if (LoaderSettings.Clients)
                {
                    // The registrations below run in this order: clients, suppliers, employees,
                    // products, product suppliers and employee concepts. Each one runs only when
                    // its LoaderSettings flag is set, the flags are independent, and every one of
                    // them receives the Origen read above.
                    Load_eClient_33(cfdi33, Origin);
                }

                if (LoaderSettings.Suppliers)
                {
                    // A failure in any of these registrations leaves Nivel at 13, so the cleanup
                    // also removes the local-tax rows written by the step before it.
                    Load_eSupplier_33(cfdi33, Origin);
                }

                if (LoaderSettings.Employees)
                {
                    // Employee loading and employee concepts also receive dataSetXml, unlike the
                    // other registrations.
                    Load_eEmployee_33(dataSetXml, cfdi33, Origin);
                }

                if (LoaderSettings.Products)
                {
                    Load_eProduct_33(cfdi33, Origin);
                }

                if (LoaderSettings.ProductSuppliers)
                {
                    Load_eProductSupplier_33(cfdi33, Origin);
                }

                if (LoaderSettings.ProductEmployees)
                {
                    Load_eEmployeeConcept_33(dataSetXml, cfdi33, Origin);
                }
            }
            catch (Exception ex)
            {

                // The cleanup is called with remove left false, so the gMaestra row, the voucher
                // header and its concepts stay unless Nivel reached 10. With Nivel 0, meaning the
                // first loader failed, it removes nothing.
                RemoveRowTablesBulk(num_doc, id_comprobante, Nivel);


                // The original exception is kept as the inner exception, and the method name is
                // prefixed to its message. If the cleanup call above throws, that exception leaves
                // the catch block instead and this line is not reached.
                throw new Exception("Load_gMaestra_33All: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Elimina las filas de las tablas dentro del dataset
        /// </summary>
        /// <param name="IdgMaestra">Id correspondiente de la tabla gMaestra</param>
        /// <param name="IdComprobante">Id correspondiente de la tabla gComprobanteEnc</param>
        /// <param name="LevelOfRemove">EL nivel para eliminar los registros de las tablas hijas se remueve en numeros</param>
        private void RemoveRowTablesBulk(int IdgMaestra, int IdComprobante = 0, int LevelOfRemove = 0, bool remove = false)
        {
            // Removes the rows of one loaded document, level by level. Each level matches a Nivel
            // step of Load_gMaestra_33All. Most blocks run for any level at or above theirs.
            // From level 10 up the payments' documents go, with their receipts from level 11 up.
            // Levels 3 and 4, and the gMaestra row
            // itself, go only when remove is true. A level of 0 removes nothing.
            try
            {
                // UUID is filled at level 1 from the document's gMaestra row. It then drives the
                // addenda, voucher, fuel account, payment and receipt lookups, so every level
                // above 1 depends on the level-1 block having run earlier in the same call.
                string UUID = string.Empty;

                //Se evaluan los niveles que va a remover.
                if (LevelOfRemove >= 1)
                {
                    // Select returns an array of DataRow, separate from the table's row
                    // collection, so rows can be removed from the table while this array is looped
                    // over; every block below relies on the same pattern. If several gMaestra rows
                    // share this NUM_DOC, UUID ends up holding the last one's.
                    DataRow[] gMaestra = data.Tables["gMaestra"].Select(string.Format("{0} = {1}", "NUM_DOC", IdgMaestra));

                    if (gMaestra != null && gMaestra.Length > 0)
                    {
                        foreach (var item in gMaestra)
                        {
                            UUID = item["UUID"].ToString();
                            // The row is removed only when remove is set, which holds for the
                            // nested calls from levels 10 and 11. Its UUID is read in either case.
                            if (remove)
                            {
                                data.Tables["gMaestra"].Rows.Remove(item);
                            }

                        }
                    }
                }

                // Related-CFDI rows store the gMaestra number in IdOperacion, so both tables are
                // filtered with IdgMaestra.
                if (LevelOfRemove >= 2)
                {
                    //Remueve los documentos relacionados.
                    DataRow[] trcfdi = data.Tables["TipoRelacionCFDI"].Select(string.Format("{0} = {1}", "IdOperacion", IdgMaestra));
                    if (trcfdi != null && trcfdi.Length > 0)
                    {
                        foreach (var item in trcfdi)
                        {
                            data.Tables["TipoRelacionCFDI"].Rows.Remove(item);
                        }
                    }

                    //Remueve la informacion del uuid relacionado.
                    DataRow[] urcfdi = data.Tables["UUIDRelacionadoCFDI"].Select(string.Format("{0} = {1}", "IdOperacion", IdgMaestra));
                    if (urcfdi != null && urcfdi.Length > 0)
                    {
                        foreach (var item in urcfdi)
                        {
                            data.Tables["UUIDRelacionadoCFDI"].Rows.Remove(item);
                        }
                    }
                }

                // The header is matched on its own NUM_DOC, which is the IdComprobante argument
                // and not the gMaestra number. When IdComprobante is 0, the filter is NUM_DOC = 0.
                if (LevelOfRemove >= 3 && remove)
                {
                    //Remueve el encabezado del CFDI(comprobante).
                    DataRow[] gComprobanceEnc = data.Tables["gComprobanteENC"].Select(string.Format("{0} = {1}", "NUM_DOC", IdComprobante));
                    if (gComprobanceEnc != null && gComprobanceEnc.Length > 0)
                    {
                        foreach (var item in gComprobanceEnc)
                        {
                            data.Tables["gComprobanteENC"].Rows.Remove(item);
                        }
                    }
                }

                // The concepts are filtered with the header number IdComprobante. The products'
                // taxes are removed before their concept row, because the concept's ClaveGuidDet
                // is needed to find them.
                if (LevelOfRemove >= 4 && remove)
                {
                    #region gComprobanteDet

                    //Remueve el detalle del comprobante (conceptos)
                    DataRow[] gComprobanteDet = data.Tables["gComprobanteDET"].Select(string.Format("{0} = {1}", "NUM_DOC", IdComprobante));
                    if (gComprobanteDet != null && gComprobanteDet.Length > 0)
                    {
                        foreach (var item in gComprobanteDet)
                        {
                            // ClaveGuidDet is compared as text, so the value is placed between
                            // single quotes in the filter.
                            DataRow[] impprod = data.Tables["ImpuestoProducto"].Select(string.Format("{0} = '{1}'", "ClaveGuidDet", item["ClaveGuidDet"]));
                            if (impprod != null && impprod.Length > 0)
                            {
                                foreach (var it in impprod)
                                {
                                    data.Tables["ImpuestoProducto"].Rows.Remove(it);
                                }
                            }
                            data.Tables["gComprobanteDET"].Rows.Remove(item);
                        }
                    }

                    #endregion
                }

                // The general tax tables are filtered on their IdComprobante column, but the value
                // is IdgMaestra, the gMaestra number that LoadImpuestos33 received, not the
                // voucher header number.
                if (LevelOfRemove >= 5)
                {                   
                    #region Impuestos

                    //Remueve los impuestos generales.
                    DataRow[] impt = data.Tables["ImpuestosTraslados"].Select(string.Format("{0} = {1}", "IdComprobante", IdgMaestra));
                    if (impt != null && impt.Length > 0)
                    {
                        foreach (var item in impt)
                        {
                            data.Tables["ImpuestosTraslados"].Rows.Remove(item);
                        }
                    }
                    DataRow[] impr = data.Tables["ImpuestosRetenciones"].Select(string.Format("{0} = {1}", "IdComprobante", IdgMaestra));
                    if (impr != null && impr.Length > 0)
                    {
                        foreach (var item in impr)
                        {
                            data.Tables["ImpuestosRetenciones"].Rows.Remove(item);
                        }
                    }

                    #endregion
                }

                // Addenda rows carry no gMaestra number, only the UUID copied from gMaestra when
                // they were added, so they are found by that text in quotes.
                if (LevelOfRemove >= 6)
                {
                    #region Addenda

                    //Remueve los valores correspondientes a la Addenda
                    DataRow[] addenda = data.Tables["AddendaNumOrden"].Select("UUID = '" + UUID + "'");
                    if (addenda != null && addenda.Length > 0)
                    {

                        foreach (var item in addenda)
                        {
                            data.Tables["AddendaNumOrden"].Rows.Remove(item);
                        }

                    }
                    #endregion
                }

                // Voucher headers are found by UUID, and each header's details are found by the
                // header's own NUM_DOC. The details are removed before the header, while its
                // NUM_DOC can still be read.
                if (LevelOfRemove >= 7)
                {
                    #region Vales de despensa

                    //Remueve los valores correspondientes a la Vales de despensa
                    DataRow[] valesDesp = data.Tables["ValesDeDespensaENC"].Select("UUID = '" + UUID + "'");
                    if (valesDesp != null && valesDesp.Length > 0)
                    {

                        foreach (var valesDespenza in valesDesp)
                        {
                            DataRow[] valesDespDet = data.Tables["ValesDeDespensaDET"].Select("NUM_DOC = " + valesDespenza["NUM_DOC"].ToString());
                            if (valesDespDet != null && valesDespDet.Length > 0)
                            {

                                foreach (var vd in valesDespDet)
                                {
                                    data.Tables["ValesDeDespensaDET"].Rows.Remove(vd);
                                }
                            }

                            data.Tables["ValesDeDespensaENC"].Rows.Remove(valesDespenza);
                        }

                    }

                    #endregion
                }

                // Foreign trade rows are matched on OperacionId = IdgMaestra. Their goods rows and
                // specific descriptions are matched on OperacionId equal to the foreign trade
                // row's NUM_DOC, and each level is removed before its parent.
                if (LevelOfRemove >= 8)
                {
                    #region ComercioExterior

                    //Remueve los valores correspondientes a la Comercio Exterior
                    DataRow[] ComercioExterior = data.Tables["ComercioExterior"].Select(string.Format("{0} = {1}", "OperacionId", IdgMaestra));
                    if (ComercioExterior != null && ComercioExterior.Length > 0)
                    {

                        foreach (var Comerc in ComercioExterior)
                        {

                            DataRow[] mercancias = data.Tables["ComercioExteriorMercancia"].Select("OperacionId = " + Comerc["NUM_DOC"].ToString());
                            if (mercancias != null && mercancias.Length > 0)
                            {
                                foreach (var mer in mercancias)
                                {
                                    // The descriptions are selected with the same foreign trade
                                    // NUM_DOC as the goods, not with the goods row, so the pass
                                    // for the first goods row removes all of them and later passes
                                    // find none.
                                    DataRow[] mercDescrip = data.Tables["MercanciaDescripcionEspecifica"].Select("OperacionId = " + Comerc["NUM_DOC"].ToString());
                                    if (mercDescrip != null && mercDescrip.Length > 0)
                                    {
                                        foreach (var descRem in mercDescrip)
                                        {
                                            data.Tables["MercanciaDescripcionEspecifica"].Rows.Remove(descRem);
                                        }
                                    }
                                    data.Tables["ComercioExteriorMercancia"].Rows.Remove(mer);
                                }
                            }

                            data.Tables["ComercioExterior"].Rows.Remove(Comerc);
                        }

                    }

                    #endregion
                }

                // Fuel account rows are matched only by the UUID written when they were loaded;
                // rows that never received a UUID are not found here.
                if (LevelOfRemove >= 9)
                {
                    #region EstadoDeCuentaCombustible

                    //Remueve los valores correspondientes a la Estado de cuenta de combustible
                    DataRow[] EstadoCuenta = data.Tables["EstadoDeCuentaCombustible"].Select("UUID = '" + UUID + "'");
                    if (EstadoCuenta != null && EstadoCuenta.Length > 0)
                    {
                        foreach (var Estado in EstadoCuenta)
                        {
                            data.Tables["EstadoDeCuentaCombustible"].Rows.Remove(Estado);
                        }
                    }
                    #endregion
                }

                if (LevelOfRemove >= 10)
                {
                    #region Complemento pago

                    //Remueve los valores correspondientes a la los complementos de pago y sus hijos
                    DataRow[] drndg = data.Tables["gMaestra"].Select(string.Format("UUID like '%{0}%'", UUID));
                    // The numbers are copied out before any removal. For each one, the payment
                    // tables are cleared and the method calls itself with level 9 and remove set,
                    // which removes that gMaestra row, its header, its concepts and its level 2 to
                    // 9 rows. Passing 9 keeps the nested call out of this block, so the recursion
                    // goes only one step deep.
                    List<int> NUMDOCS = new List<int>();
                    foreach (DataRow item in drndg)
                    {
                        NUMDOCS.Add(Convert.ToInt32(item["NUM_DOC"]));
                    }
                    //Si la cantidad de elementos es mayor que 0
                    if (drndg != null && drndg.Length > 0)
                    {
                        //Remueve los registros por cada numero de documento en la tabla gMaestra
                        foreach (int NUM_DOC in NUMDOCS)
                        {
                            //Carga el dataRow de la tabla ComplementosPagosTotales por el NUM_DOC
                            DataRow[] drs2 = data.Tables["ComplementosPagosTotales"].Select(string.Format("{0} = {1}", "OperacionId", NUM_DOC));

                            //Remueve el dataRow de complementos pagos totales, esta operacion depende del resultado de la linea de arriba.
                            if (drs2 != null && drs2.Length > 0)
                            {
                                // Payment totals are keyed by OperacionId = the gMaestra number
                                // and hang from no other payment row, so they are removed on their
                                // own first.
                                foreach (var item in drs2)
                                {
                                    data.Tables["ComplementosPagosTotales"].Rows.Remove(item);
                                }
                            }

                            //Carga los dataRow de la tabla gComprobanteENC 
                            DataRow[] drgCompEncb = data.Tables["gComprobanteENC"].Select(string.Format("{0} = {1}", "IdgMaestra", NUM_DOC));

                            //Carga los dataRow de la tabla ComplementosPagosPago con el numero de documento obtenido de gMaestra
                            DataRow[] drCompPagPago = data.Tables["ComplementosPagosPago"].Select(string.Format("{0} = {1}", "OperacionId", NUM_DOC));

                            //Ingresa para remover la informacion de la tabla ComplementosPagosPago
                            if (drCompPagPago != null && drCompPagPago.Length > 0)
                            {
                                // Each payment's related documents and tax groups are keyed by the
                                // payment row's NUM_DOC. Each tax group's withholdings and
                                // transfers are keyed by the tax group's NUM_DOC. At every step
                                // the children go before their parent, so the parent's NUM_DOC is
                                // still readable when they are selected.
                                foreach (var Pagos in drCompPagPago)
                                {
                                    //Carga los dataRow de la tabla ComplementosPagosDoctoRelacionado con el id correspondiente.
                                    DataRow[] drCompPagDoctoRel = data.Tables["ComplementosPagosDoctoRelacionado"].Select("OperacionId = " + Pagos["NUM_DOC"].ToString());

                                    //Remueve segun el resultado de la linea anterior
                                    if (drCompPagDoctoRel != null && drCompPagDoctoRel.Length > 0)
                                    {
                                        foreach (var item in drCompPagDoctoRel)
                                        {
                                            data.Tables["ComplementosPagosDoctoRelacionado"].Rows.Remove(item);
                                        }
                                    }

                                    //Carga los dataRow de la tabla ComplementosPagosImpuestos con el mismo numero de documento
                                    DataRow[] drCompPagImp = data.Tables["ComplementosPagosImpuestos"].Select("OperacionId = " + Pagos["NUM_DOC"].ToString());
                                    //Ingresa con los dataRow de impuestos
                                    if (drCompPagImp != null && drCompPagImp.Length > 0)
                                    {
                                        // For every tax group, withholdings and transfers are
                                        // removed first, then the group itself.
                                        foreach (var imp in drCompPagImp)
                                        {
                                            //Remueve los dataRow de Retenciones
                                            DataRow[] drCompPagRet = data.Tables["ComplementosPagosRetencion"].Select("OperacionId = " + imp["NUM_DOC"].ToString());
                                            if (drCompPagRet != null && drCompPagRet.Length > 0)
                                            {
                                                foreach (var item in drCompPagRet)
                                                {
                                                    data.Tables["ComplementosPagosRetencion"].Rows.Remove(item);
                                                }
                                            }

                                            //Remueve los dataRow de los impuestos trasladados.
                                            DataRow[] drCompPagTras = data.Tables["ComplementosPagosTraslado"].Select("OperacionId = " + imp["NUM_DOC"].ToString());
                                            if (drCompPagTras != null && drCompPagTras.Length > 0)
                                            {
                                                foreach (var item in drCompPagTras)
                                                {
                                                    data.Tables["ComplementosPagosTraslado"].Rows.Remove(item);
                                                }
                                            }

                                            //Remueve los dataRow de la tabla ComplementosPagosImpuestos
                                            data.Tables["ComplementosPagosImpuestos"].Rows.Remove(imp);
                                        }
                                    }

                                    //Remueve los dataRow de la tabla ComplementosPagosPago
                                    data.Tables["ComplementosPagosPago"].Rows.Remove(Pagos);
                                }
                            }

                            // From level 11 up the document's receipts go too; the recursive call
                            // below removes its master and voucher rows.
                            if (LevelOfRemove >= 11 && drgCompEncb != null && drgCompEncb.Length > 0)
                            {
                                // Receipts are matched on ComprobanteId = the NUM_DOC of the first
                                // header found for this gMaestra number. The header array was read
                                // before the payment rows were removed, and only its first element
                                // is used, both here and for the nested call.
                                foreach (var Recibos in data.Tables["gRecibos"].Select(string.Format("{0} = {1}", "ComprobanteId", drgCompEncb[0]["NUM_DOC"])))
                                {
                                    data.Tables["gRecibos"].Rows.Remove(Recibos);
                                }
                            }

                            //Ingresa la funcion recursivamente.
                            RemoveRowTablesBulk(NUM_DOC, drgCompEncb != null && drgCompEncb.Length > 0 ? Convert.ToInt32(drgCompEncb[0]["NUM_DOC"]) : 0, 9, true);
                        }
                    }
                    #endregion
                }

                // This block runs only when the level is exactly 11, after the level-10 block.
                // Rows already removed there are no longer in gMaestra, so the LIKE filter here
                // finds only rows that are still present.
                if (LevelOfRemove == 11)
                {
                    #region Recibos de nomina
                    //Remueve los valores correspondientes a los recibos de nomina y sus hijos
                    DataRow[] drndg = data.Tables["gMaestra"].Select(string.Format("UUID like '%{0}%'", UUID));
                    if (drndg != null && drndg.Length > 0)
                    {
                        foreach (var item in drndg)
                        {
                            DataRow[] drgCompEnc = data.Tables["gComprobanteENC"].Select(string.Format("{0} = {1}", "IdgMaestra", item["NUM_DOC"]));

                            // opid stays 0 when the gMaestra row has no header, so the receipt
                            // filter and the nested call then use 0 as the header number.
                            int opid = 0;
                            if (drgCompEnc != null && drgCompEnc.Length > 0)
                            {
                                opid = Convert.ToInt32(drgCompEnc[0]["NUM_DOC"]);
                            }

                            DataRow[] drRecibos = data.Tables["gRecibos"].Select(string.Format("{0} = {1}", "ComprobanteId", opid));
                            if (drRecibos != null && drRecibos.Length > 0)
                            {
                                foreach (var Recibos in drRecibos)
                                {
                                    data.Tables["gRecibos"].Rows.Remove(Recibos);
                                }
                            }
                            // Because this block runs only at level 11, the conditional always
                            // passes 9. The nested call then removes the row and its levels 1 to 9
                            // with remove set, without re-entering the level-10 or level-11
                            // blocks.
                            RemoveRowTablesBulk(Convert.ToInt32(item["NUM_DOC"]), opid, LevelOfRemove == 11 ? 9 : LevelOfRemove - 1, true);

                        }


                    }
                    #endregion
                }

                if (LevelOfRemove >= 12)
                {
                    #region ACuentaTerceros
                    // Third-party rows are keyed by gMaestraID. From Load_gMaestra_33All this
                    // level is reached only as part of 13, since Nivel goes from 11 to 13.
                    DataRow[] gCuentaT = data.Tables["ACuentaTerceros"].Select(string.Format("{0} = {1}", "gMaestraID", IdgMaestra));
                    if (gCuentaT != null && gCuentaT.Length > 0)
                    {
                        foreach (var item in gCuentaT)
                        {
                            data.Tables["ACuentaTerceros"].Rows.Remove(item);
                        }
                    }
                    #endregion
                }

                if(LevelOfRemove>=13)
                {
                    #region Impuestos locales
                    // The local-tax header, withholding and transfer tables all store the gMaestra
                    // number in IdgMaestra. They share no parent key, so the three are removed
                    // independently.
                    DataRow[] drImLoc = data.Tables["ImpuestosLocales"].Select(string.Format("{0} = {1}", "IdgMaestra", IdgMaestra));
                    if(drImLoc != null && drImLoc.Length > 0)
                    {
                        foreach (var imLoc in drImLoc)
                        {
                            data.Tables["ImpuestosLocales"].Rows.Remove(imLoc);
                        }
                    }

                    DataRow[] drImLocRe = data.Tables["ImpuestosRetencionesLocales"].Select(string.Format("{0} = {1}", "IdgMaestra", IdgMaestra));
                    if (drImLocRe != null && drImLocRe.Length > 0)
                    {
                        foreach (var imLocRe in drImLocRe)
                        {
                            data.Tables["ImpuestosRetencionesLocales"].Rows.Remove(imLocRe);
                        }
                    }

                    DataRow[] drImLocTra = data.Tables["ImpuestosTrasladosLocales"].Select(string.Format("{0} = {1}", "IdgMaestra", IdgMaestra));
                    if (drImLocTra != null && drImLocTra.Length > 0)
                    {
                        foreach (var imLocTra in drImLocTra)
                        {
                            data.Tables["ImpuestosTrasladosLocales"].Rows.Remove(imLocTra);
                        }
                    }

                    #endregion
                }
            }

            catch (Exception ex)
            {
                // The rethrown exception carries the caught message with a space appended.
                throw new Exception(ex.Message + " ");
            }
        }

        #endregion

        #region 32

        /// <summary>
        /// Adds at most one AddendaNumOrden row for the document: the first numOrden element in the
        /// file at XmlPath whose text is not blank.
        /// </summary>
        private void Load_Addenda_32_33_40(string XmlPath, int IdMaestra)
        {
            string NumOrden = string.Empty;
            XmlDocument xmlDoc = new XmlDocument();
            // A file that cannot be read or parsed is ignored. The XmlDocument stays empty,
            // DocumentElement is null, and the check below adds nothing.
            try
            {
                xmlDoc.Load(XmlPath);
            }
            catch (Exception)
            {
            }


            if (xmlDoc != null && xmlDoc.DocumentElement != null)
            {

                // GetElementsByTagName searches the whole tree in document order. The loop stops
                // at the first element with non-blank text; if none has text, NumOrden ends up
                // blank and no row is written.
                foreach (XmlNode item in xmlDoc.GetElementsByTagName("numOrden"))
                {
                    NumOrden = item.InnerText;
                    if (!string.IsNullOrWhiteSpace(NumOrden))
                    {
                        break;
                    }
                }

                if (!string.IsNullOrWhiteSpace(NumOrden))
                {

                    // Both keys come from the current row count: with 4 rows already in the table,
                    // CVE_ENC and NUM_DOC are both 5.
                    int row = data.Tables["AddendaNumOrden"].Rows.Count;

                    DataRow drAddenda = data.Tables["AddendaNumOrden"].NewRow();

                    drAddenda["CVE_ENC"] = row + 1;
                    drAddenda["CVE_BLOQ"] = DBNull.Value;
                    drAddenda["NUM_DOC"] = row + 1;
                    drAddenda["FHA_ALTA"] = DateTime.Now;
                    drAddenda["FHA_CAMBIO"] = DBNull.Value;
                    drAddenda["USUARIO"] = GLOBAL.gUsuario.Login;
                    drAddenda["ULTIMOUSR"] = DBNull.Value;
                    drAddenda["ACTUALIZADO"] = DBNull.Value;
                    drAddenda["NUMDOCPADRE"] = 0;
                    drAddenda["BLQPADRE"] = 0;
                    drAddenda["CONT_ENC"] = 1;
                    drAddenda["numOrden"] = NumOrden;
                    // The UUID is read from gMaestra by position IdMaestra - 1. This finds the
                    // document only while gMaestra NUM_DOC values equal their 1-based row
                    // positions; for NUM_DOC 3, for example, it reads the third row.
                    drAddenda["UUID"] = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();



                    drAddenda.Table.Rows.Add(drAddenda);

                }
            }


        }

        /// <summary>
        /// Adds one ValesDeDespensaENC row for each valesdedespensa:ValesDeDespensa element in the
        /// file at xmlPath. It then adds one ValesDeDespensaDET row for each Concepto in the first
        /// Conceptos element.
        /// </summary>
        private void Load_ValesDeDespensa_32_33_40(string xmlPath, int IdMaestra)
        {
            XmlDocument x = new XmlDocument();
            // As in the addenda loader, a file that fails to load leaves an empty document; both
            // element searches then return nothing and no rows are added.
            try
            {
                x.Load(xmlPath);
            }
            catch (Exception)
            {
            }
            try
            {
                // Element names are matched as written, prefix included, so only elements carrying
                // the valesdedespensa prefix are found.
                foreach (XmlNode importe in x.GetElementsByTagName("valesdedespensa:ValesDeDespensa"))
                {

                    // NUM_DOC is the row count plus one, for example 2 when the table already
                    // holds one row; CVE_ENC is not set on these header rows.
                    int numdoc = data.Tables["ValesDeDespensaENC"].Rows.Count + 1;

                    DataRow drValesDesp = data.Tables["ValesDeDespensaENC"].NewRow();


                    drValesDesp["CVE_BLOQ"] = DBNull.Value;
                    drValesDesp["NUM_DOC"] = numdoc;
                    drValesDesp["FHA_ALTA"] = DateTime.Now;
                    drValesDesp["FHA_CAMBIO"] = DBNull.Value;
                    drValesDesp["USUARIO"] = GLOBAL.gUsuario.Login;
                    drValesDesp["ULTIMOUSR"] = DBNull.Value;
                    drValesDesp["ACTUALIZADO"] = DBNull.Value;
                    drValesDesp["NUMDOCPADRE"] = 0;
                    drValesDesp["BLQPADRE"] = 0;
                    drValesDesp["CONT_ENC"] = 1;

                    foreach (XmlAttribute item in importe.Attributes)
                    {

                        // Attribute names are lowercased before the switch, so the match ignores
                        // case; attributes with other names are skipped.
                        switch (item.Name.ToLower())
                        {
                            case "version":
                                drValesDesp["version"] = Convert.ToDouble(item.Value);
                                break;

                            case "tipooperacion":
                                drValesDesp["tipoOperacion"] = item.Value;
                                break;

                            case "registropatronal":
                                drValesDesp["registroPatronal"] = item.Value;
                                break;

                            case "numerodecuenta":
                                drValesDesp["numeroDeCuenta"] = item.Value;
                                break;

                            case "total":
                                drValesDesp["total"] = Convert.ToDouble(item.Value);
                                // The UUID is set only in the total case, so a header without a
                                // total attribute gets no UUID and the level-7 cleanup, which
                                // searches by UUID, does not find it.
                                drValesDesp["UUID"] = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();
                                break;
                        }
                    }

                    drValesDesp.Table.Rows.Add(drValesDesp);
                }

                // Only the first Conceptos element is read, and all of its Concepto children are
                // tied to a single header.
                XmlNodeList Conceptos = x.GetElementsByTagName("valesdedespensa:Conceptos");
                if (Conceptos != null && Conceptos.Count > 0)
                {

                    foreach (XmlNode importe in ((XmlElement)Conceptos[0]).GetElementsByTagName("valesdedespensa:Concepto"))
                    {
                        // CVE_ENC for the detail is the detail table's row count plus one, counted
                        // across all documents, not per header.
                        int row = data.Tables["ValesDeDespensaDET"].Rows.Count;

                        // Each detail takes the NUM_DOC of the last ValesDeDespensaENC row, which
                        // is the header just added when the file held one. If the file has several
                        // headers, all details go to the last of them.
                        int cverow = data.Tables["ValesDeDespensaENC"].Rows.Count;

                        DataRow drValesDespDET = data.Tables["ValesDeDespensaDET"].NewRow();

                        drValesDespDET["CVE_BLOQ"] = DBNull.Value;
                        drValesDespDET["CVE_ENC"] = row + 1;
                        drValesDespDET["NUM_DOC"] = data.Tables["ValesDeDespensaENC"].Rows[cverow - 1]["NUM_DOC"];
                        drValesDespDET["FHA_ALTA"] = DateTime.Now;
                        drValesDespDET["FHA_CAMBIO"] = DBNull.Value;
                        drValesDespDET["ACTUALIZADO"] = DBNull.Value;
                        drValesDespDET["USUARIO"] = GLOBAL.gUsuario.Login;
                        drValesDespDET["CONT_ENC"] = 1;

                        foreach (XmlAttribute item in importe.Attributes)
                        {

                            switch (item.Name.ToLower())
                            {
                                case "identificador":
                                    drValesDespDET["identificador"] = item.Value;
                                    break;

                                case "fecha":
                                    // The text 0001-01-01T00:00:00 is stored as a null date. Any
                                    // other text goes through Convert.ToDateTime, and an
                                    // unparsable value there throws into the catch below.
                                    if (item.Value != "0001-01-01T00:00:00")
                                    {
                                        drValesDespDET["fecha"] = Convert.ToDateTime(item.Value);
                                    }
                                    else
                                    {
                                        drValesDespDET["fecha"] = DBNull.Value;
                                    }
                                    break;

                                case "rfc":
                                    drValesDespDET["rfc"] = item.Value;
                                    break;

                                case "curp":
                                    drValesDespDET["curp"] = item.Value;
                                    break;

                                case "nombre":
                                    drValesDespDET["nombre"] = item.Value;
                                    break;

                                case "numseguridadsocial":
                                    drValesDespDET["numSeguridadSocial"] = item.Value;
                                    break;

                                case "importe":
                                    drValesDespDET["importe"] = Convert.ToDouble(item.Value);
                                    break;
                            }
                        }

                        drValesDespDET.Table.Rows.Add(drValesDespDET);
                    }
                }


            }
            catch (Exception ex)
            {
                // Any failure while reading attributes or adding rows is rethrown with the method
                // name prefixed to the message.
                throw new Exception("Load_ValesDeDespensa_32__33_40: " + ex.Message);
            }

        }

        /// <summary>
        /// Adds one EstadoDeCuentaCombustible row for each fuel account element. The XML is parsed
        /// from the XmlContent string field, not from a file path.
        /// </summary>
        private void Load_EstadoDeCuentaCombustible_33_40(int IdMaestra)
        {

            XmlDocument x = new XmlDocument();

            try
            {
                // A parse failure is ignored and leaves an empty document, so both element
                // searches below return empty lists and no rows are added.
                x.LoadXml(XmlContent);
            }
            catch (Exception)
            {
            }

            try
            {
                XmlNodeList e11 = null;

                // Elements with the ecc12 prefix are used. Only when none exist are ecc11 elements
                // read, so one document never contributes rows from both.
                e11 = x.GetElementsByTagName("ecc12:EstadoDeCuentaCombustible");
                if (e11.Count == 0)
                {
                    e11 = x.GetElementsByTagName("ecc11:EstadoDeCuentaCombustible");
                }

                foreach (XmlNode importe in e11)
                {
                    // The keys are the row count plus one: with 2 rows present, CVE_ENC and
                    // NUM_DOC are both 3.
                    int numdoc = data.Tables["EstadoDeCuentaCombustible"].Rows.Count;

                    DataRow drEstadoDeCuenta = data.Tables["EstadoDeCuentaCombustible"].NewRow();

                    drEstadoDeCuenta["CVE_ENC"] = numdoc + 1;
                    drEstadoDeCuenta["CVE_BLOQ"] = DBNull.Value;
                    drEstadoDeCuenta["NUM_DOC"] = numdoc + 1;
                    drEstadoDeCuenta["FHA_ALTA"] = DateTime.Now;
                    drEstadoDeCuenta["FHA_CAMBIO"] = DBNull.Value;
                    drEstadoDeCuenta["USUARIO"] = GLOBAL.gUsuario.Login;
                    drEstadoDeCuenta["ULTIMOUSR"] = DBNull.Value;
                    drEstadoDeCuenta["ACTUALIZADO"] = DBNull.Value;
                    drEstadoDeCuenta["NUMDOCPADRE"] = 0;
                    drEstadoDeCuenta["BLQPADRE"] = 0;
                    drEstadoDeCuenta["CONT_ENC"] = 1;

                    foreach (XmlAttribute item in importe.Attributes)
                    {

                        // As in the voucher loader, attribute names are lowercased so the match
                        // ignores case, and amounts are parsed with the current culture.
                        switch (item.Name.ToLower())
                        {
                            case "tipooperacion":
                                drEstadoDeCuenta["TipoOperacion"] = item.Value;
                                break;

                            case "numerodecuenta":
                                drEstadoDeCuenta["NumeroDeCuenta"] = item.Value;
                                break;

                            case "subtotal":
                                drEstadoDeCuenta["SubTotal"] = Convert.ToDouble(item.Value);
                                break;

                            case "total":
                                drEstadoDeCuenta["Total"] = Convert.ToDouble(item.Value);
                                // As with vouchers, the UUID is written only when a total
                                // attribute is present, taken from the gMaestra row at position
                                // IdMaestra - 1.
                                drEstadoDeCuenta["UUID"] = data.Tables["gMaestra"].Rows[IdMaestra - 1]["UUID"].ToString();
                                break;
                        }
                    }

                    drEstadoDeCuenta.Table.Rows.Add(drEstadoDeCuenta);
                }

            }
            catch (Exception ex)
            {
                // The prefixed message is what Load_gMaestra_33All wraps again when this step
                // fails.
                throw new Exception("Load_EstadoDeCuentaCombustible_33_40: " + ex.Message);
            }

        }

        #endregion

        #endregion
    }
}
