/*
 * Builds T-SQL script text that replaces the stored complement and addenda rows of one record;
 * nothing here runs SQL, the caller executes the returned string. Each builder deletes existing
 * rows that match its key, inserts fresh rows and then bumps a counter in dbConf_Bloq. A row's
 * CVE_BLOQ and NUM_DOC come from the dbConf_Bloq entry whose description names the table and whose
 * status is 'A'; the script then adds one to FOL_ACT so the next read yields a new number. Values
 * go through EscapeSqlText before they are placed inside quoted literals, and USUARIO comes from
 * gUsuario.Iniciales.
 */
using System;

using LORVAVEX.EVRERA.MensajeSistema;
using static LORVAVEX.EVRERA.GLOBAL;

using LORVAVEX.MINETRA.Framework.Library;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using System.Collections.Generic;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Turns any value into text for a single-quoted SQL literal by doubling each apostrophe,
        /// so O'Neil becomes O''Neil and the literal still ends where the script expects. Null
        /// yields an empty string, so the literal becomes '' instead of NULL.
        /// </summary>
        private static string EscapeSqlText(object value)
        {
            return value == null ? string.Empty : value.ToString().Replace("'", "''");
        }

        public string BuildComplementoComercioExterior(List<CLS_ComercioExteriorSATInfo> ComplementoComercioExteriorList, string ComercioExteriorTableName, string ComercioExtMercanciaTableName, string MercanciaDescEspecificaTableName)
        {
            StringBuilder lSb = new StringBuilder();
            StringBuilder lSbCer = new StringBuilder();
            try
            {
                // An empty list yields an empty script, so the caller gets nothing to run rather
                // than a script that only deletes.
                if (ComplementoComercioExteriorList.Count <= 0)
                    return string.Empty;

                foreach (CLS_ComercioExteriorSATInfo lComerExtSAT in ComplementoComercioExteriorList)
                {
                    // These objects supply only column names; the values come from the list item.
                    // Keeping both sides in the same order is what lines each value up with its
                    // column.
                    CLS_ComercioExteriorSATFieldNames lC = new CLS_ComercioExteriorSATFieldNames();
                    CLS_MercanciaSATFieldNames lM = new CLS_MercanciaSATFieldNames();
                    CLS_DescripcionEspecificaSATFieldNames lD = new CLS_DescripcionEspecificaSATFieldNames();
                    CLS_PropietarioSATFieldNames lPro = new CLS_PropietarioSATFieldNames();
                    CLS_EmisorSATFieldNames lE = new CLS_EmisorSATFieldNames();
                    CLS_DomicilioEmisorSATFieldNames lDE = new CLS_DomicilioEmisorSATFieldNames();
                    CLS_ReceptorSATFieldNames lR = new CLS_ReceptorSATFieldNames();
                    CLS_DomicilioReceptorSATFieldNames lDR = new CLS_DomicilioReceptorSATFieldNames();
                    CLS_DestinatarioSATFieldNames lDest = new CLS_DestinatarioSATFieldNames();
                    CLS_DomicilioDestinatarioSATFieldNames lDste = new CLS_DomicilioDestinatarioSATFieldNames();

                    // The header's folio is kept in these variables because the merchandise
                    // inserts, appended later, refer to @IdComercioExt as their parent key.
                    lSb.AppendLine("declare @BookId_ComercioExt numeric(9,0)");
                    lSb.AppendLine("declare @IdComercioExt numeric(9,0)");

                    // Deletes run grandchild first: descriptions whose operation id is the NUM_DOC
                    // of a merchandise row belonging to a header of @IdMaestra. Deleting the
                    // header first would leave no path from @IdMaestra to these rows.
                    lSb.AppendLine(string.Format("delete {0} where {1} in (Select DEM.NUM_DOC from {3} as [M] left outer join {2} as [DEM] on M.NUM_DOC = DEM.OperacionIdSAT Where M.OperacionIdSAT = @IdMaestra);", MercanciaDescEspecificaTableName, lD.OperacionId, ComercioExtMercanciaTableName, ComercioExteriorTableName));
                    // Removes merchandise rows whose operation id equals the NUM_DOC of the header
                    // row tied to @IdMaestra, again before that header is gone.
                    lSb.AppendLine(string.Format("delete {0} where {1} = (Select NUM_DOC from {2} Where {1} = @IdMaestra);", ComercioExtMercanciaTableName, lM.OperacionId, ComercioExteriorTableName));
                    // Only after its children are gone is the header itself removed.
                    lSb.AppendLine(string.Format("delete {0} where {1} = @IdMaestra;", ComercioExteriorTableName, lC.OperacionId));

                    // Reads the active counter for the header table: cve_bloq becomes CVE_BLOQ and
                    // the current FOL_ACT becomes this row's NUM_DOC. If FOL_ACT is 57, the header
                    // gets NUM_DOC 57 and the update below leaves 58 for the next row.
                    lSb.AppendLine(string.Format("select @BookId_ComercioExt = cve_bloq, @IdComercioExt = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';", "ComercioExteriorSAT"));
                    lSb.AppendLine(string.Format("Insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ComercioExteriorTableName));
                    lSb.AppendLine(string.Format("{0},{1},{2},{3},{4},{5},", lC.Version, lC.MotivoTraslado, lC.TipoOperacion,
                        lC.ClaveDePedimento, lC.CertificadoOrigen, lC.NumCertificadoOrigen));
                    lSb.AppendLine(string.Format("{0},{1},{2},{3},{4},{5},", lC.NumeroExportadorConfiable, lC.Incoterm, lC.Subdivision, 
                        lC.Observaciones, lC.TipoCambioUSD, lC.TotalUSD));
                    lSb.AppendLine(string.Format("{0},{1},", lPro.PropietarioNumRegIdTrib, lPro.ResidenciaFiscal));
                    lSb.AppendLine(string.Format("{0},{1},{2},{3},", lDest.NumRegIdTrib, lDest.Rfc, lDest.Curp, lDest.Nombre));
                    lSb.AppendLine(string.Format("{0},{1},{2},{3},{4},", lDste.Calle, lDste.NumeroExterior, lDste.NumeroInterior, 
                        lDste.Colonia, lDste.Localidad));
                    lSb.AppendLine(string.Format("{0},{1},{2},{3},{4},", lDste.Referencia, lDste.Municipio, lDste.Estado, lDste.Pais, 
                        lDste.CodigoPostal));
                    lSb.AppendLine(string.Format("{0},", lE.Curp));
                    lSb.AppendLine(string.Format("{0},{1},{2},{3},{4},", lDE.Calle, lDE.NumeroExterior, lDE.NumeroInterior, lDE.Colonia, 
                        lDE.Localidad));
                    lSb.AppendLine(string.Format("{0},{1},{2},{3},{4},", lDE.Referencia, lDE.Municipio, lDE.Estado, lDE.Pais, 
                        lDE.CodigoPostal));
                    lSb.AppendLine(string.Format("{0},", lR.NumRegIdTrib));
                    lSb.AppendLine(string.Format("{0},{1},{2},{3},{4},", lDR.Calle, lDR.NumeroExterior, lDR.NumeroInterior, lDR.Colonia, 
                        lDR.Localidad));
                    lSb.AppendLine(string.Format("{0},{1},{2},{3},{4},", lDR.Referencia, lDR.Municipio, lDR.Estado, lDR.Pais, 
                        lDR.CodigoPostal));
                    lSb.AppendLine(string.Format("{0},{1},{2}) ", lC.OperacionId, lC.OperacionBookId, lC.OperacionGenericId));

                    // CONT_ENC is written as 1 for the header.
                    lSb.AppendLine(string.Format(" values(@BookId_ComercioExt, @IdComercioExt,getdate(),'{0}',1,", EscapeSqlText(gUsuario.Iniciales)));
                    // Nullable CertificadoOrigen is emitted unquoted and replaced by 0 when it has
                    // no value.
                    lSb.Append(string.Format("'{0}','{1}','{2}','{3}',{4},'{5}',", EscapeSqlText(ComplementoComercioExteriorList[0].Version),
                        EscapeSqlText(ComplementoComercioExteriorList[0].MotivoTraslado),
                        EscapeSqlText(ComplementoComercioExteriorList[0].TipoOperacion),
                        EscapeSqlText(ComplementoComercioExteriorList[0].ClaveDePedimento),
                        ComplementoComercioExteriorList[0].CertificadoOrigen.HasValue
                            ? ComplementoComercioExteriorList[0].CertificadoOrigen
                            : 0,
                        EscapeSqlText(ComplementoComercioExteriorList[0].NumCertificadoOrigen)));
                    // Subdivision falls back to 0 like CertificadoOrigen; TipoCambioUSD and
                    // TotalUSD are written unquoted, as plain numbers.
                    lSb.Append(string.Format("'{0}','{1}',{2},'{3}',{4},{5},",
                        EscapeSqlText(ComplementoComercioExteriorList[0].NumeroExportadorConfiable),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Incoterm),
                        ComplementoComercioExteriorList[0].Subdivision.HasValue
                            ? ComplementoComercioExteriorList[0].Subdivision
                            : 0,
                        EscapeSqlText(ComplementoComercioExteriorList[0].Observaciones),
                        ComplementoComercioExteriorList[0].TipoCambioUSD,
                        ComplementoComercioExteriorList[0].TotalUSD));
                    lSb.Append(string.Format("'{0}','{1}',", EscapeSqlText(ComplementoComercioExteriorList[0].Propietario.NumRegIdTrib),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Propietario.ResidenciaFiscal)));
                    lSb.Append(string.Format("'{0}','{1}','{2}','{3}',", EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.NumRegIdTrib),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Rfc),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Curp),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Nombre)));
                    lSb.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',", 
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Calle),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.NumeroExterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.NumeroInterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Colonia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Localidad)));
                    lSb.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',", 
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Referencia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Municipio),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Estado),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Pais),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.CodigoPostal)));
                    lSb.Append(string.Format("'{0}',", EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Curp)));
                    lSb.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Calle),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.NumeroExterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.NumeroInterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Colonia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Localidad)));
                    lSb.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Referencia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Municipio),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Estado),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Pais),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.CodigoPostal)));
                    lSb.Append(string.Format("'{0}',", EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.NumRegIdTrib)));
                    lSb.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Calle),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.NumeroExterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.NumeroInterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Colonia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Localidad)));
                    lSb.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Referencia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Municipio),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Estado),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Pais),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.CodigoPostal)));
                    // The last three columns are OperacionId, OperacionBookId and
                    // OperacionGenericId: the header points to @IdMaestra, which is what the
                    // deletes above search for, and both other ids are 0.
                    lSb.Append(string.Format("{0},{1},{2})", "@IdMaestra",0, 0));
                    // Runs after the insert has taken FOL_ACT, so this header keeps its number and
                    // the next read of the same counter gets the following one.
                    lSb.AppendLine("Update dbConf_Bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_ComercioExt");

                    // Merchandise and description statements collect in a separate builder and are
                    // appended after all header text, so they run once the header insert has set
                    // @IdComercioExt.
                    if (ComplementoComercioExteriorList[0].Mercancias.Count > 0)
                    {
                        // Declared once per outer item, before the loop, because each merchandise
                        // and description insert below reuses the same variables.
                        lSbCer.AppendLine("declare @BookId_ComercioExtMercancia numeric(9,0)");
                        lSbCer.AppendLine("declare @IdComercioExtMercancia numeric(9,0)");
                        lSbCer.AppendLine("declare @BookId_MercanciaDescEspecifica numeric(9,0)");
                        lSbCer.AppendLine("declare @IdMercanciaDescEspecifica numeric(9,0)");
                        foreach (var lMer in ComplementoComercioExteriorList[0].Mercancias)
                        {
                            // The merchandise counter is read again for every item because the
                            // update after each insert moves it on; with FOL_ACT at 10, three
                            // items get NUM_DOC 10, 11 and 12.
                            lSbCer.AppendLine(@"select @BookId_ComercioExtMercancia = cve_bloq, @IdComercioExtMercancia = FOL_ACT from dbconf_bloq where des_bloq = 'ComercioExteriorMercanciaSAT' and estatus = 'A';");
                            lSbCer.AppendLine(String.Format("Insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ComercioExtMercanciaTableName));
                            lSbCer.AppendLine(string.Format("{0},{1},{2},", lM.NoIdentificacion, lM.FraccionArancelaria, lM.UnidadAduana));
                            // Append without a newline, so the column list closes and the
                            // following " values(" continues on the same line; the leading space
                            // keeps the tokens apart.
                            lSbCer.Append(String.Format("{0},{1},{2},{3})", lM.CantidadAduana, lM.ValorUnitarioAduana, lM.ValorDolares, lM.OperacionId));
                            lSbCer.AppendLine(string.Format(" values(@BookId_ComercioExtMercancia, @IdComercioExtMercancia,getdate(),'{0}',1,", EscapeSqlText(gUsuario.Iniciales)));
                            lSbCer.Append(String.Format("'{0}','{1}','{2}',", EscapeSqlText(lMer.NoIdentificacion), EscapeSqlText(lMer.FraccionArancelaria), EscapeSqlText(lMer.UnidadAduana)));
                            // The merchandise row's operation id is the header's NUM_DOC held in
                            // @IdComercioExt, which links it to the header for the deletes above.
                            lSbCer.Append(String.Format("{0},{1},{2},{3})", lMer.CantidadAduana, lMer.ValorUnitarioAduana, lMer.ValorDolares, "@IdComercioExt"));
                            lSbCer.AppendLine("Update dbConf_Bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_ComercioExtMercancia");

                            // Descriptions for this item are written right after its insert and
                            // update, while @IdComercioExtMercancia still holds this item's
                            // NUM_DOC.
                            if (lMer.DescripcionesEspecificas.Count > 0)
                            {
                                foreach (var lDescMer in lMer.DescripcionesEspecificas)
                                {
                                    // Each description re-reads its own counter, so consecutive
                                    // descriptions get consecutive NUM_DOC values.
                                    lSbCer.AppendLine(@"select @BookId_MercanciaDescEspecifica = cve_bloq, @IdMercanciaDescEspecifica = FOL_ACT from dbconf_bloq where des_bloq = 'MercanciaDescripcionEspecificaSAT' and estatus = 'A';");
                                    lSbCer.Append(String.Format("Insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", MercanciaDescEspecificaTableName));
                                    lSbCer.AppendLine(string.Format("{0},{1},{2},{3},{4}) ", lD.Marca, lD.Modelo, lD.SubModelo, lD.NumeroSerie, lD.OperacionId));
                                    lSbCer.Append(string.Format(" values(@BookId_MercanciaDescEspecifica, @IdMercanciaDescEspecifica,getdate(),'{0}',1,", EscapeSqlText(gUsuario.Iniciales)));
                                    // The description's operation id is the NUM_DOC of the
                                    // merchandise just inserted, which the first delete matches
                                    // through DEM.NUM_DOC.
                                    lSbCer.AppendLine(String.Format("'{0}','{1}','{2}','{3}',{4})", EscapeSqlText(lDescMer.Marca), EscapeSqlText(lDescMer.Modelo), EscapeSqlText(lDescMer.SubModelo), EscapeSqlText(lDescMer.NumeroSerie), "@IdComercioExtMercancia"));
                                    lSbCer.AppendLine("Update dbConf_Bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_MercanciaDescEspecifica");
                                }
                            }
                        }
                    }
                    else { throw new Exception("El complemento no tiene mercancias!"); }
                }

                // The merchandise text goes after the header statements so @IdComercioExt has been
                // set when the merchandise inserts use it.
                lSb.AppendLine(string.Format("{0}", lSbCer.ToString()));
            }
            catch (Exception){ }
            return lSb.ToString();
        }
        
        /// <summary>
        /// Returns a script that replaces the order-number addenda row for one UUID and order
        /// number, drawing its NUM_DOC from the 'AddendaNumOrdenSAT' counter.
        /// </summary>
        public string BuildAddendanumOrden(CLS_AddendaNumOrden_Info AddendanumOrden, string TableAddendanumOrden)
        {
            StringBuilder lSb = new StringBuilder();
            try
            {
                lSb.AppendLine("declare @BookId_numOrden numeric(9,0)");
                lSb.AppendLine("declare @IdnumOrden numeric(9,0)");
                // Deleting the row with the same UUID and order number first means running the
                // script twice leaves one row, not two.
                lSb.AppendLine("delete " + TableAddendanumOrden + " where UUIDSAT = '" + EscapeSqlText(AddendanumOrden.UUID) + "' and numOrdenSAT = '" + EscapeSqlText(AddendanumOrden.numOrden) + "';");
                lSb.AppendLine("Select @BookId_numOrden = cve_bloq, @IdnumOrden = FOL_ACT from dbConf_Bloq where Des_Bloq = 'AddendaNumOrdenSAT' and Estatus = 'A';");
                lSb.AppendLine("Insert into " + TableAddendanumOrden + "(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC, numOrdenSAT, UUIDSAT)");
                lSb.AppendLine("Values(@BookId_numOrden, @IdnumOrden, getdate(), '" + EscapeSqlText(gUsuario.Iniciales) + "', 1, '" + EscapeSqlText(AddendanumOrden.numOrden) + "', '" + EscapeSqlText(AddendanumOrden.UUID) + "');");
                // Moves the counter on after the insert, so the next addenda row gets a new
                // NUM_DOC.
                lSb.AppendLine("Update dbConf_Bloq set FOL_ACT = (FOL_ACT + 1) where cve_bloq = @BookId_numOrden;");
            }
            catch(Exception lEx)
            {
                // On failure the partial script is dropped and replaced by a single line starting
                // with --, a T-SQL comment, so executing the result changes nothing. A null
                // addenda object fails on its first property read at the delete line and yields
                // the properties message; a non-null object with a blank table name yields the
                // book message; otherwise the exception text is kept.
                lSb.Clear();
                lSb.AppendLine("--" + ((AddendanumOrden != null) ? (!string.IsNullOrWhiteSpace(TableAddendanumOrden) ? "Error: " + lEx.Message : "No encontre el nombre del book deonde guardar el campo NumOrden.") : "No encontre las propiedades del campo NumOrden"));
            }
            return lSb.ToString();
        }

        /// <summary>
        /// Returns a script that replaces the meal voucher header for one UUID and its detail rows,
        /// with one NUM_DOC from the 'ValesDeDespensaSAT' counter for the header and all details.
        /// </summary>
        public string BuildComplementoValesDeDespensa(CLS_ValesDeDespensa_Info ValesDeDespensa, string TableValesDeDespensa, string TableValesDeDespensaDET)
        {
            StringBuilder lSb = new StringBuilder();
            try
            {
                lSb.AppendLine("declare @BookId_VDD numeric(9,0)");
                lSb.AppendLine("declare @IdValesDeDespensa numeric(9,0)");
                lSb.AppendLine("declare @NUM_DOCDET numeric(9,0)");
                // The old header's NUM_DOC is captured before the delete removes it, because it is
                // the only key that finds the old detail rows. With no old header @NUM_DOCDET
                // stays NULL, and the later comparison with NULL deletes no details.
                lSb.AppendLine("Select @NUM_DOCDET = NUM_DOC from " + TableValesDeDespensa + " Where UUIDSAT = '" + EscapeSqlText(ValesDeDespensa.UUID) + "' And NUM_DOC > 0;");
                lSb.AppendLine("delete " + TableValesDeDespensa + " where UUIDSAT = '" + EscapeSqlText(ValesDeDespensa.UUID) + "' And NUM_DOC > 0;");
                lSb.AppendLine("Select @BookId_VDD = cve_bloq, @IdValesDeDespensa = FOL_ACT from dbConf_Bloq where Des_Bloq = 'ValesDeDespensaSAT' and Estatus = 'A';");
                // Header columns match the values line that follows one to one; total is written
                // as a quoted literal like the other fields.
                lSb.AppendLine("Insert into " + TableValesDeDespensa + "(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC, versionSAT, tipoOperacionSAT, registroPatronalSAT, numeroDeCuentaSAT, totalSAT, UUIDSAT)");
                lSb.AppendLine(string.Format("Values(@BookId_VDD, @IdValesDeDespensa, getdate(), '{0}', 1, '{1}', '{2}', '{3}', '{4}', '{5}', '{6}');", EscapeSqlText(gUsuario.Iniciales), EscapeSqlText(ValesDeDespensa.version), EscapeSqlText(ValesDeDespensa.tipoOperacion), EscapeSqlText(ValesDeDespensa.registroPatronal), EscapeSqlText(ValesDeDespensa.numeroDeCuenta), EscapeSqlText(ValesDeDespensa.total), EscapeSqlText(ValesDeDespensa.UUID)));
                // Old details are removed by the captured NUM_DOC after the new header is in
                // place; they carry no UUID of their own.
                lSb.AppendLine("delete " + TableValesDeDespensaDET + " where NUM_DOC = @NUM_DOCDET;");
                // Every detail row reuses the header's CVE_BLOQ and NUM_DOC, which ties the
                // details to that header, and each is written with CONT_DET 1.
                foreach (CLS_ValesDeDespensaDET_Info lVDDDet in ValesDeDespensa.Detalles)
                {
                    lSb.AppendLine("Insert into " + TableValesDeDespensaDET + "(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_DET, identificadorSAT, fechaSAT, rfcSAT, curpSAT, nombreSAT, numSeguridadSocialSAT, importeSAT)");
                    // The date is parsed with Convert.ToDateTime and written in 24-hour form with
                    // an unpadded hour, so nine in the morning becomes 9:00:00 rather than
                    // 09:00:00.
                    lSb.AppendLine(string.Format("Values(@BookId_VDD, @IdValesDeDespensa, getdate(), '{0}', 1, '{1}', '{2}', '{3}', '{4}', '{5}', '{6}', '{7}');", EscapeSqlText(gUsuario.Iniciales), EscapeSqlText(lVDDDet.identificador), Convert.ToDateTime(lVDDDet.fecha).ToString("yyyy-MM-dd H:mm:ss"), EscapeSqlText(lVDDDet.rfc), EscapeSqlText(lVDDDet.curp), EscapeSqlText(lVDDDet.nombre), EscapeSqlText(lVDDDet.numSeguridadSocial), EscapeSqlText(lVDDDet.importe)));
                }
                // The counter advances once for the whole voucher, since header and details share
                // one number.
                lSb.AppendLine("Update dbConf_Bloq set FOL_ACT = (FOL_ACT + 1) where cve_bloq = @BookId_VDD;");
            }
            catch (Exception) { }
            return lSb.ToString();
        }
        /// <summary>
        /// Returns a script that replaces the single fuel statement header row for one UUID, with
        /// NUM_DOC from the 'EstadoDeCuentaCombustibleSAT' counter; unlike the voucher builder it
        /// writes no detail rows.
        /// </summary>
        public string BuildEstadoDeCuentaCombustible(CLS_EstadoDeCuentaCombustibleInfo EstadoDeCuentaCombustible, string TableEstadoDeCuentaCombustible)
        {
            StringBuilder lSb = new StringBuilder();
            try
            {
                lSb.AppendLine("declare @BookId_VDD numeric(9,0)");
                lSb.AppendLine("declare @IdEstadoDeCuentaCombustible numeric(9,0)");
                lSb.AppendLine("declare @NUM_DOCDET numeric(9,0)");
                lSb.AppendLine("Select @NUM_DOCDET = NUM_DOC from " + TableEstadoDeCuentaCombustible + " Where UUID = '" + EscapeSqlText(EstadoDeCuentaCombustible.UUID) + "' And NUM_DOC > 0;");
                // Removing the row with the same UUID before the insert keeps one row per UUID
                // when the script is run again.
                lSb.AppendLine("delete " + TableEstadoDeCuentaCombustible + " where UUID = '" + EscapeSqlText(EstadoDeCuentaCombustible.UUID) + "' And NUM_DOC > 0;");
                lSb.AppendLine("Select @BookId_VDD = cve_bloq, @IdEstadoDeCuentaCombustible = FOL_ACT from dbConf_Bloq where Des_Bloq = 'EstadoDeCuentaCombustibleSAT' and Estatus = 'A';");
                lSb.AppendLine("Insert into "+TableEstadoDeCuentaCombustible+"(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,  TipoOperacion, NumeroDeCuenta, SubTotal,Total, UUID)");
                // SubTotal and Total go in as quoted literals after escaping, in the same order as
                // the column list above.
                lSb.AppendLine(string.Format("Values(@BookId_VDD, @IdEstadoDeCuentaCombustible, getdate(), '{0}', 1, '{1}', '{2}','{3}', '{4}', '{5}');", EscapeSqlText(gUsuario.Iniciales), EscapeSqlText(EstadoDeCuentaCombustible.TipoOperacion), EscapeSqlText(EstadoDeCuentaCombustible.NumeroDeCuenta), EscapeSqlText(EstadoDeCuentaCombustible.SubTotal), EscapeSqlText(EstadoDeCuentaCombustible.Total), EscapeSqlText(EstadoDeCuentaCombustible.UUID)));
                // Moves the counter on so the next statement row gets a new NUM_DOC.
                lSb.AppendLine("Update dbConf_Bloq set FOL_ACT = (FOL_ACT + 1) where cve_bloq = @BookId_VDD;");
            }
            catch (Exception) { }
            return lSb.ToString();
        }
    }
}
