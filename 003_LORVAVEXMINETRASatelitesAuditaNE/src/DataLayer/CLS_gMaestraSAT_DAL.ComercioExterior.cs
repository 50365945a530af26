/*
 * Builds, but does not run, a T-SQL script that replaces the foreign-trade complement rows tied to
 * one master record, which the script refers to through the variable @IdMaestra. The script first
 * deletes existing description, goods and header rows, then inserts one header row, one row per
 * goods item and one row per specific description of each item. Every insert takes its block key
 * and document number from an active dbconf_bloq counter row and then increments that counter, so
 * the number just read becomes the key that child rows point to. Column names come from the
 * field-name classes, values come from the first complement in the list, and text values pass
 * through EscapeSqlText. The script never declares @IdMaestra, so whoever runs it must declare and
 * set that variable in the same batch.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.Facturak.Data;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        public string BuildComplementoComercioExterior(List<CLS_ComercioExteriorSATInfo> ComplementoComercioExteriorList, string ComercioExteriorTableName, string ComercioExtMercanciaTableName, string MercanciaDescEspecificaTableName)
        {
            // Collects the variable declarations, the three deletes, the header insert and its
            // counter update.
            StringBuilder sNewIdAssignmentCompComercioExterior = new StringBuilder();
            // Collects the goods and description inserts, which are appended to the main builder
            // after the loop.
            StringBuilder sNewIdAssignmentCompComercioExteriorMerc = new StringBuilder();
            try
            {

                // An empty list skips all work and returns string.Empty through the else branch
                // below.
                if (ComplementoComercioExteriorList.Count > 0)
                {
                    foreach (CLS_ComercioExteriorSATInfo Complemento in ComplementoComercioExteriorList)
                    {
                        #region FieldNames
                        // These objects supply only column names. Every column list built from
                        // them must be matched one for one, in the same order, by the value list
                        // built from the complement further down.
                        CLS_ComercioExteriorSATFieldNames fnComercioExterior = new CLS_ComercioExteriorSATFieldNames();
                        CLS_MercanciaSATFieldNames fnMercancia = new CLS_MercanciaSATFieldNames();
                        CLS_DescripcionEspecificaSATFieldNames fnDescripcionEspecifica = new CLS_DescripcionEspecificaSATFieldNames();
                        CLS_PropietarioSATFieldNames fnPropietario = new CLS_PropietarioSATFieldNames();
                        CLS_EmisorSATFieldNames fnEmisor = new CLS_EmisorSATFieldNames();
                        CLS_DomicilioEmisorSATFieldNames fnDomicilioEmisor = new CLS_DomicilioEmisorSATFieldNames();
                        CLS_ReceptorSATFieldNames fnReceptor = new CLS_ReceptorSATFieldNames();
                        CLS_DomicilioReceptorSATFieldNames fnDomicilioReceptor = new CLS_DomicilioReceptorSATFieldNames();
                        CLS_DestinatarioSATFieldNames fnDestinatario = new CLS_DestinatarioSATFieldNames();
                        CLS_DomicilioDestinatarioSATFieldNames fnDomicilioDestinatario = new CLS_DomicilioDestinatarioSATFieldNames();
                        #endregion

                        // These variables receive the block key and current folio of the header
                        // counter. They are used as CVE_BLOQ and NUM_DOC of the header row, and
                        // @IdComercioExt later links the goods rows.
                        sNewIdAssignmentCompComercioExterior.AppendLine("declare @BookId_ComercioExt numeric(9,0)");
                        sNewIdAssignmentCompComercioExterior.AppendLine("declare @IdComercioExt numeric(9,0)");

                        #region DeleteQuerys
                        // Deletes the description rows whose link column holds the NUM_DOC of a
                        // goods row, where that goods row belongs to a header row of @IdMaestra.
                        // The subquery finds these rows through the goods and header tables, so
                        // this delete must run before those tables are emptied. When a header has
                        // no goods, the left join yields NULL, and NULL matches nothing in IN.
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("delete {0} where {1} in (Select DEM.NUM_DOC from {3} as [M] left outer join {2} as [DEM] on M.NUM_DOC = DEM.OperacionIdSAT Where M.OperacionIdSAT = @IdMaestra);",
                                                                              MercanciaDescEspecificaTableName, fnDescripcionEspecifica.OperacionId, ComercioExtMercanciaTableName, ComercioExteriorTableName));

                        // Deletes the goods rows that point at the header's NUM_DOC. The same
                        // column name filters the header table, so both tables need that column.
                        // The = comparison needs the subquery to return at most one header row.
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("delete {0} where {1} = (Select NUM_DOC from {2} Where {1} = @IdMaestra);",
                                                                            ComercioExtMercanciaTableName, fnMercancia.OperacionId, ComercioExteriorTableName));

                        // The header rows go last, after the two deletes above have used them to
                        // find their children.
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("delete {0} where {1} = @IdMaestra;",
                                                                           ComercioExteriorTableName, fnComercioExterior.OperacionId));
                        #endregion

                        #region InsertQuery ComercioExterior

                        // Reads the block key and current folio from the active counter row
                        // labelled ComercioExteriorSAT. If no row matches, the freshly declared
                        // variables stay NULL.
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("select @BookId_ComercioExt = cve_bloq, @IdComercioExt = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';",
                                                                                                  "ComercioExteriorSAT"));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("Insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ComercioExteriorTableName));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2},{3},{4},{5},",
                                                                              fnComercioExterior.Version, fnComercioExterior.MotivoTraslado, fnComercioExterior.TipoOperacion, fnComercioExterior.ClaveDePedimento,
                                                                              fnComercioExterior.CertificadoOrigen, fnComercioExterior.NumCertificadoOrigen));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2},{3},{4},{5},",
                                                                              fnComercioExterior.NumeroExportadorConfiable, fnComercioExterior.Incoterm, fnComercioExterior.Subdivision,
                                                                              fnComercioExterior.Observaciones, fnComercioExterior.TipoCambioUSD, fnComercioExterior.TotalUSD));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},", fnPropietario.PropietarioNumRegIdTrib, fnPropietario.ResidenciaFiscal));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2},{3},", fnDestinatario.NumRegIdTrib, fnDestinatario.Rfc, fnDestinatario.Curp, fnDestinatario.Nombre));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2},{3},{4},", fnDomicilioDestinatario.Calle, fnDomicilioDestinatario.NumeroExterior,
                                                                          fnDomicilioDestinatario.NumeroInterior, fnDomicilioDestinatario.Colonia, fnDomicilioDestinatario.Localidad));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2},{3},{4},", fnDomicilioDestinatario.Referencia, fnDomicilioDestinatario.Municipio,
                                                                          fnDomicilioDestinatario.Estado, fnDomicilioDestinatario.Pais, fnDomicilioDestinatario.CodigoPostal));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},", fnEmisor.Curp));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2},{3},{4},", fnDomicilioEmisor.Calle, fnDomicilioEmisor.NumeroExterior,
                                                                          fnDomicilioEmisor.NumeroInterior, fnDomicilioEmisor.Colonia, fnDomicilioEmisor.Localidad));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2},{3},{4},", fnDomicilioEmisor.Referencia, fnDomicilioEmisor.Municipio,
                                                                          fnDomicilioEmisor.Estado, fnDomicilioEmisor.Pais, fnDomicilioEmisor.CodigoPostal));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},", fnReceptor.NumRegIdTrib));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2},{3},{4},", fnDomicilioReceptor.Calle, fnDomicilioReceptor.NumeroExterior,
                                                                          fnDomicilioReceptor.NumeroInterior, fnDomicilioReceptor.Colonia, fnDomicilioReceptor.Localidad));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2},{3},{4},", fnDomicilioReceptor.Referencia, fnDomicilioReceptor.Municipio,
                                                                          fnDomicilioReceptor.Estado, fnDomicilioReceptor.Pais, fnDomicilioReceptor.CodigoPostal));
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0},{1},{2}) ", fnComercioExterior.OperacionId, fnComercioExterior.OperacionBookId,
                                                                          fnComercioExterior.OperacionGenericId));

                        // Opens the value list with the block key, the folio as NUM_DOC, the
                        // server time, the escaped user initials and a constant 1 for CONT_ENC.
                        sNewIdAssignmentCompComercioExterior.AppendLine(string.Format(" values(@BookId_ComercioExt, @IdComercioExt,getdate(),'{0}',1,",
                                                                              EscapeSqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales)));
                        // Text values are escaped and wrapped in quotes, while CertificadoOrigen
                        // is written without quotes. A null CertificadoOrigen becomes 0, so a null
                        // gives `0` and a value of 1 gives `1`.
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}','{2}','{3}',{4},'{5}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Version),
                        EscapeSqlText(ComplementoComercioExteriorList[0].MotivoTraslado),
                        EscapeSqlText(ComplementoComercioExteriorList[0].TipoOperacion),
                        EscapeSqlText(ComplementoComercioExteriorList[0].ClaveDePedimento),
                        ComplementoComercioExteriorList[0].CertificadoOrigen.HasValue ? ComplementoComercioExteriorList[0].CertificadoOrigen : 0,
                        EscapeSqlText(ComplementoComercioExteriorList[0].NumCertificadoOrigen)));
                        // Subdivision follows the same null-to-0 rule. TipoCambioUSD and TotalUSD
                        // are written unquoted in their ToString form, so they must render as SQL
                        // numbers.
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}',{2},'{3}',{4},{5},",
                        EscapeSqlText(ComplementoComercioExteriorList[0].NumeroExportadorConfiable),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Incoterm),
                        ComplementoComercioExteriorList[0].Subdivision.HasValue ? ComplementoComercioExteriorList[0].Subdivision : 0,
                        EscapeSqlText(ComplementoComercioExteriorList[0].Observaciones),
                        ComplementoComercioExteriorList[0].TipoCambioUSD,
                        ComplementoComercioExteriorList[0].TotalUSD));
                        // Propietario, Destinatario, Emisor and Receptor, along with their
                        // Domicilio objects, are dereferenced without a check. They must be
                        // non-null on the first complement.
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Propietario.NumRegIdTrib),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Propietario.ResidenciaFiscal)));
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}','{2}','{3}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.NumRegIdTrib),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Rfc),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Curp),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Nombre)));
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Calle),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.NumeroExterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.NumeroInterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Colonia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Localidad)));
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Referencia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Municipio),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Estado),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.Pais),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Destinatario.Domicilio.CodigoPostal)));
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Curp)));
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Calle),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.NumeroExterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.NumeroInterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Colonia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Localidad)));
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Referencia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Municipio),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Estado),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.Pais),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Emisor.Domicilio.CodigoPostal)));
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.NumRegIdTrib)));
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Calle),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.NumeroExterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.NumeroInterior),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Colonia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Localidad)));
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("'{0}','{1}','{2}','{3}','{4}',",
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Referencia),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Municipio),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Estado),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.Pais),
                        EscapeSqlText(ComplementoComercioExteriorList[0].Receptor.Domicilio.CodigoPostal)));
                        // Closes the value list: @IdMaestra goes into OperacionId, and the two
                        // remaining link columns get 0.
                        sNewIdAssignmentCompComercioExterior.Append(string.Format("{0},{1},{2})",
                        "@IdMaestra",
                        0,
                        0));
                        // Advances the counter after the insert, so the row just written keeps the
                        // value read before. For example, with FOL_ACT at 41 the header gets
                        // NUM_DOC 41 and the counter becomes 42.
                        sNewIdAssignmentCompComercioExterior.AppendLine("Update dbConf_Bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_ComercioExt");
                        #endregion

                        #region InsertQuery ComercioExterior_Mercancia & ComercioExterior_Mercancia_DescEspecifica
                        // Goods are required. If the first complement has none, the code throws
                        // with a message saying it has no goods instead of emitting goods
                        // statements.
                        if (ComplementoComercioExteriorList[0].Mercancias.Count > 0)
                        {
                            // These four variables are reused by every goods and description
                            // insert. Each iteration below reassigns them before use.
                            sNewIdAssignmentCompComercioExteriorMerc.AppendLine("declare @BookId_ComercioExtMercancia numeric(9,0)");
                            sNewIdAssignmentCompComercioExteriorMerc.AppendLine("declare @IdComercioExtMercancia numeric(9,0)");
                            sNewIdAssignmentCompComercioExteriorMerc.AppendLine("declare @BookId_MercanciaDescEspecifica numeric(9,0)");
                            sNewIdAssignmentCompComercioExteriorMerc.AppendLine("declare @IdMercanciaDescEspecifica numeric(9,0)");
                            // One goods insert is emitted per item, each followed by the inserts
                            // for that item's descriptions, so every description follows its own
                            // goods row in the script.
                            foreach (CLS_MercanciaSATInfo Mercancia in ComplementoComercioExteriorList[0].Mercancias)
                            {
                                // Reads the counter again for every item, which picks up the
                                // increment made by the previous item's update. With FOL_ACT at 7,
                                // the first item gets NUM_DOC 7 and the second gets 8.
                                sNewIdAssignmentCompComercioExteriorMerc.AppendLine(string.Format("select @BookId_ComercioExtMercancia = cve_bloq, @IdComercioExtMercancia = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';",
                                                                                                        "ComercioExteriorMercanciaSAT"));
                                //Inserta listado de Mercancias 
                                sNewIdAssignmentCompComercioExteriorMerc.AppendLine(string.Format("Insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", ComercioExtMercanciaTableName));
                                sNewIdAssignmentCompComercioExteriorMerc.AppendLine(string.Format("{0},{1},{2},",
                                                                                        fnMercancia.NoIdentificacion, fnMercancia.FraccionArancelaria, fnMercancia.UnidadAduana));
                                sNewIdAssignmentCompComercioExteriorMerc.Append(string.Format("{0},{1},{2},{3})",
                                                                                        fnMercancia.CantidadAduana, fnMercancia.ValorUnitarioAduana,
                                                                                        fnMercancia.ValorDolares, fnMercancia.OperacionId));
                                // Same fixed leading values as the header, but using the goods
                                // counter variables.
                                sNewIdAssignmentCompComercioExteriorMerc.AppendLine(string.Format(" values(@BookId_ComercioExtMercancia, @IdComercioExtMercancia,getdate(),'{0}',1,",
                                                                              EscapeSqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales)));
                                sNewIdAssignmentCompComercioExteriorMerc.Append(string.Format("'{0}','{1}','{2}',",
                                    EscapeSqlText(Mercancia.NoIdentificacion),
                                    EscapeSqlText(Mercancia.FraccionArancelaria),
                                    EscapeSqlText(Mercancia.UnidadAduana)));
                                // Quantity and amounts are written unquoted in ToString form. The
                                // link value is the variable @IdComercioExt, which holds the
                                // header's NUM_DOC, so each goods row points at the header
                                // inserted above.
                                sNewIdAssignmentCompComercioExteriorMerc.Append(string.Format("{0},{1},{2},{3})",
                                    Mercancia.CantidadAduana,
                                    Mercancia.ValorUnitarioAduana,
                                    Mercancia.ValorDolares,
                                    "@IdComercioExt"));
                                // Advances the goods counter so that the next item, or a later
                                // run, gets a new NUM_DOC.
                                sNewIdAssignmentCompComercioExteriorMerc.AppendLine("Update dbConf_Bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_ComercioExtMercancia");

                                // Descriptions are optional. An item without them produces only
                                // its goods insert and counter update.
                                if (Mercancia.DescripcionesEspecificas.Count > 0)
                                {
                                    foreach (CLS_DescipcionEspecificaSATInfo DescEspecifica in Mercancia.DescripcionesEspecificas)
                                    {
                                        // Each description reads its own counter row, labelled
                                        // MercanciaDescripcionEspecificaSAT, for its block key and
                                        // NUM_DOC.
                                        sNewIdAssignmentCompComercioExteriorMerc.AppendLine(string.Format("select @BookId_MercanciaDescEspecifica = cve_bloq, @IdMercanciaDescEspecifica = FOL_ACT from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';",
                                                                                                                "MercanciaDescripcionEspecificaSAT"));

                                        // Append and AppendLine together keep the fixed columns
                                        // and the description columns in one column list.
                                        sNewIdAssignmentCompComercioExteriorMerc.Append(string.Format("Insert into {0}(CVE_BLOQ,  NUM_DOC, FHA_ALTA, USUARIO, CONT_ENC,", MercanciaDescEspecificaTableName));
                                        sNewIdAssignmentCompComercioExteriorMerc.AppendLine(string.Format("{0},{1},{2},{3},{4}) ",
                                                                             fnDescripcionEspecifica.Marca, fnDescripcionEspecifica.Modelo, fnDescripcionEspecifica.SubModelo,
                                                                             fnDescripcionEspecifica.NumeroSerie, fnDescripcionEspecifica.OperacionId));

                                        // Opens the values with the description counter's key and
                                        // folio, the server time, the escaped initials and 1.
                                        sNewIdAssignmentCompComercioExteriorMerc.Append(string.Format(" values(@BookId_MercanciaDescEspecifica, @IdMercanciaDescEspecifica,getdate(),'{0}',1,",
                                                                              EscapeSqlText(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales)));
                                        sNewIdAssignmentCompComercioExteriorMerc.AppendLine(string.Format("'{0}','{1}','{2}','{3}',{4})",
                                            EscapeSqlText(DescEspecifica.Marca),
                                            EscapeSqlText(DescEspecifica.Modelo),
                                            EscapeSqlText(DescEspecifica.SubModelo),
                                            EscapeSqlText(DescEspecifica.NumeroSerie),
                                            "@IdComercioExtMercancia"));
                                        // Advances the description counter after each description
                                        // row, in the same way as the other two counters.
                                        sNewIdAssignmentCompComercioExteriorMerc.AppendLine("Update dbConf_Bloq set fol_act = fol_act + 1 where cve_bloq = @BookId_MercanciaDescEspecifica");
                                    }
                                }
                            }
                        }
                        else
                            throw new Exception("El complemento no tiene mercancias!");
                        #endregion
                    }
                }
                else
                    return string.Empty;
                // The goods and description statements are added once, after the header
                // statements. The final order is declarations, deletes, header insert, goods
                // inserts and description inserts.
                sNewIdAssignmentCompComercioExterior.AppendLine(string.Format("{0}", sNewIdAssignmentCompComercioExteriorMerc.ToString())); //Se añaden queries de Mercancia & DescEspecifica
            }
            catch (Exception)
            {
            }
            // Returns the full script text for the caller to run in a batch that declares
            // @IdMaestra.
            return sNewIdAssignmentCompComercioExterior.ToString();
        }

        /// <summary>
        /// Makes a value fit inside a single-quoted SQL literal by doubling each single quote, so
        /// it's becomes it''s. Non-string values go through ToString first. A null value returns
        /// null, and string.Format writes null as empty text, so '{0}' becomes ''.
        /// </summary>
        private static string EscapeSqlText(object value)
        {
            return value == null ? null : value.ToString().Replace("'", "''");
        }
    }
}
