/*
 * Converts the XML elements in a version 4.0 Comprobante's Complemento into rows of the payment
 * tables in the class's shared data tables. For each complement element it reads the Totales and
 * Pago nodes, the DoctoRelacionado nodes under each Pago, and the retention and transfer tax nodes
 * at both the related-document and payment level. Each new row gets a sequential key, and child
 * rows point to their parent through OperacionId. The first Pago of an element writes its date and
 * amount into the last gMaestra row; each later Pago calls InsertGenericDOC and links to the id
 * that call leaves behind.
 */
using System;
using System.Data;
using System.Linq;
using CFDlibSerializer.Entities.Cfd40;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
  public partial class CLS_LoaderDataSet
  {
    /// <summary>
    /// Expects Comprobante40.Complemento to be non-null and IdgMaestra to be a 1-based position in
    /// the gMaestra table. IdComprobante is only passed on by reference to InsertGenericDOC. Any
    /// failure, including a null Complemento or an out-of-range IdgMaestra, ends up in the catch
    /// below.
    /// </summary>
    private void Load_ComplementosPagos40(Comprobante Comprobante40, int IdgMaestra, int IdComprobante)
    {

      // Rows added before an exception stay in the tables, because nothing here removes them when
      // the catch runs.
      try
      {

        // A Complemento with a null or empty Any array adds no rows and leaves gMaestra untouched.
        if (Comprobante40.Complemento.Any != null && Comprobante40.Complemento.Any.Length > 0)
        {
          string[] excludeComplements = { "tfd", "registrofiscal" };
          string supportedVersionPre = "";
          string sellSupportedPre = "pago20";
          foreach (System.Xml.XmlElement item in Comprobante40.Complemento.Any)
          {
            // Only the prefixes "tfd" and "registrofiscal" are skipped. Any other prefix passes
            // the second test, and an empty prefix also passes the first, because
            // "pago20".Contains("") is true. The match is case-sensitive and uses the literal
            // prefix, not the namespace URI.
            supportedVersionPre = item.Prefix;
            /*REVISEM SE SEA TFD O COMPLEMENTO PAGOS ANTES DE DECIDIR NO PROCESAR*/
            if (sellSupportedPre.Contains(supportedVersionPre) || !excludeComplements.Contains(supportedVersionPre))
            {
              // The prefix becomes part of every tag name searched below, so "pago20" turns into
              // "pago20:" and the Pago search looks for "pago20:Pago". With no prefix, bare names
              // such as "Pago" are searched.
              if (supportedVersionPre != "")
              {
                supportedVersionPre = supportedVersionPre + ":";
              }
              else
              {
                supportedVersionPre = "";
              }

              #region Totales
              // GetElementsByTagName matches descendants at any depth in document order, not just
              // direct children, so every Totales node anywhere under the element is collected.
              System.Xml.XmlNodeList pagosTotalesNodes = item.GetElementsByTagName(supportedVersionPre + "Totales");

              if (pagosTotalesNodes.Count == 0)
              {
                pagosTotalesNodes = item.GetElementsByTagName(supportedVersionPre + "Totales");
              }
              #endregion Totales

              #region Pagos10
              // Like the Totales search, this gathers every Pago descendant under the element.
              // Each match becomes one ComplementosPagosPago row in the loop below.
              System.Xml.XmlNodeList pagosPagosNodes = item.GetElementsByTagName(supportedVersionPre + "Pago");

              if (pagosPagosNodes.Count == 0)
              {
                pagosPagosNodes = item.GetElementsByTagName(supportedVersionPre + "Pago");
              }
              #endregion Pagos10
              /*OBTENER O DEFINIR LAS SIGUIENTES VARIABLES
               * ID DE GMAESTRA Y DE COMPROBANTE
               * NUMERO DE PAGO
               * FOLIO DEL CFDI PADRE
               * */
              int m_dDocP_IdGMaestra = IdgMaestra;
              // This holds the gMaestra id that Pago rows point to. InsertGenericDOC may replace
              // it by reference, and the new value then applies to that Pago and to every later
              // Pago of this element.
              int m_dDocP_IdComprobante = IdComprobante;
              // Counts the Pago nodes already handled in this complement element and starts again
              // at 0 for each element. It decides whether a Pago updates the existing gMaestra row
              // or goes through InsertGenericDOC.
              short m_dDocP_Parcialidad = 0;
              // IdgMaestra is used as a 1-based row position, so a value of 0 or one above the row
              // count throws. The UUID read here is the base of the folio built for the second and
              // later payments.
              string m_dParcial_CFDPadreUUID = Convert.ToString(data.Tables["gMaestra"].Rows[IdgMaestra - 1]["UUID"]);
              /*TERMINA DECLARACION*/


              #region Loop de Totales
              foreach (System.Xml.XmlNode xNode in pagosTotalesNodes)
              {
                // The key is the current row count plus one, so the first Totales row gets 1. Keys
                // stay unique only while rows are appended to this table and never removed.
                int rowIdn = data.Tables["ComplementosPagosTotales"].Rows.Count;
                System.Data.DataRow row = data.Tables["ComplementosPagosTotales"].NewRow();

                row["CVE_ENC"] = rowIdn + 1;
                row["CVE_BLOQ"] = System.DBNull.Value;
                row["NUM_DOC"] = rowIdn + 1;
                row["FHA_ALTA"] = DateTime.Now;
                row["FHA_CAMBIO"] = System.DBNull.Value;
                row["USUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
                row["ULTIMOUSR"] = System.DBNull.Value;
                row["ACTUALIZADO"] = System.DBNull.Value;
                row["NUMDOCPADRE"] = 0;
                row["BLQPADRE"] = 0;
                row["CONT_ENC"] = 1;
                // Totales rows always link to the IdgMaestra passed in, never to an id produced
                // later by InsertGenericDOC.
                row["OperacionId"] = m_dDocP_IdGMaestra;

                // Attribute names are compared after ToLower, so "MontoTotalPagos" and
                // "montototalpagos" both match. Unknown attributes are ignored, and a column whose
                // attribute is missing keeps the new row's default.
                foreach (System.Xml.XmlAttribute xAttrib in xNode.Attributes)
                {
                  switch (xAttrib.Name.ToLower())
                  {
                    case "totalretencionesiva":
                      row["TotalRetencionesIVA"] = xAttrib.Value;
                      break;
                    case "totalretencionesisr":
                      row["TotalRetencionesISR"] = xAttrib.Value;
                      break;
                    case "totalretencionesieps":
                      row["TotalRetencionesIEPS"] = xAttrib.Value;
                      break;
                    case "totaltrasladosbaseiva16":
                      row["TotalTrasladosBaseIVA16"] = xAttrib.Value;
                      break;
                    case "totaltrasladosimpuestoiva16":
                      row["TotalTrasladosImpuestoIVA16"] = xAttrib.Value;
                      break;
                    case "totaltrasladosbaseiva8":
                      row["TotalTrasladosBaseIVA8"] = xAttrib.Value;
                      break;
                    case "totaltrasladosimpuestoiva8":
                      row["TotalTrasladosImpuestoIVA8"] = xAttrib.Value;
                      break;
                    case "totaltrasladosbaseiva0":
                      row["TotalTrasladosBaseIVA0"] = xAttrib.Value;
                      break;
                    case "totaltrasladosimpuestoiva0":
                      row["TotalTrasladosImpuestoIVA0"] = xAttrib.Value;
                      break;
                    case "totaltrasladosbaseivaexento":
                      row["TotalTrasladosBaseIVAExento"] = xAttrib.Value;
                      break;
                    case "montototalpagos":
                      row["MontoTotalPagos"] = xAttrib.Value;
                      break;
                  }
                }

                // The row is added only after it is filled. The next row's count-based key
                // therefore reflects it.
                row.Table.Rows.Add(row);
              }
              #endregion Loop de Totales


              #region Loop de Pagos
              foreach (System.Xml.XmlNode xNode in pagosPagosNodes)
              {
                // Unlike the Totales loop, the plus one is included here, so rowIdn is exactly
                // this Pago's CVE_ENC. It is reused as OperacionId by the DoctoRelacionado rows
                // and by the payment-level tax rows.
                int rowIdn = data.Tables["ComplementosPagosPago"].Rows.Count + 1;
                System.Data.DataRow row = data.Tables["ComplementosPagosPago"].NewRow();

                row["CVE_ENC"] = rowIdn;
                row["CVE_BLOQ"] = System.DBNull.Value;
                row["NUM_DOC"] = rowIdn;
                row["FHA_ALTA"] = DateTime.Now;
                row["FHA_CAMBIO"] = System.DBNull.Value;
                row["USUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
                row["ULTIMOUSR"] = System.DBNull.Value;
                row["ACTUALIZADO"] = System.DBNull.Value;
                row["NUMDOCPADRE"] = 0;
                row["BLQPADRE"] = 0;
                row["CONT_ENC"] = 1;
                // The version is always written as "2.0", whatever prefix the element actually
                // carried.
                row["Version"] = "2.0";

                // Only the attributes listed below are copied, as their raw string values.
                // FechaPago and Monto must be filled here, because the branch after this loop
                // reads them.
                foreach (System.Xml.XmlAttribute xAttrib in xNode.Attributes)
                {
                  switch (xAttrib.Name.ToLower())
                  {
                    #region Campos Raiz

                    case "fechapago":
                      row["FechaPago"] = xAttrib.Value;
                      break;
                    case "formadepagop":
                      row["FormaDePagoP"] = xAttrib.Value;
                      break;
                    case "monedap":
                      row["MonedaP"] = xAttrib.Value;
                      break;
                    case "tipocambiop":
                      row["TipoCambioP"] = xAttrib.Value;
                      break;
                    case "monto":
                      row["Monto"] = xAttrib.Value;
                      break;
                    case "numoperacion":
                      row["NumOperacion"] = xAttrib.Value;
                      break;
                    case "rfcemisorctaord":
                      row["RfcEmisorCtaOrd"] = xAttrib.Value;
                      break;
                    case "nombancoordext":
                      row["NomBancoOrdExt"] = xAttrib.Value;
                      break;
                    case "ctaordenante":
                      row["CtaOrdenante"] = xAttrib.Value;
                      break;
                    case "rfcemisorctaben":
                      row["RfcEmisorCtaBen"] = xAttrib.Value;
                      break;
                    case "ctabeneficiario":
                      row["CtaBeneficiario"] = xAttrib.Value;
                      break;
                    case "tipocadpago":
                      row["TipoCadPago"] = xAttrib.Value;
                      break;
                    case "certpago":
                      row["CertPago"] = xAttrib.Value;
                      break;
                    case "cadpago":
                      row["CadPago"] = xAttrib.Value;
                      break;
                    case "sellopago":
                      row["SelloPago"] = xAttrib.Value;
                      break;
                    #endregion Campos Raiz
                  }
                }
                // Only the first Pago of the element goes this way. It copies its date and amount
                // into the last gMaestra row, which is not necessarily the row at IdgMaestra - 1
                // read above.
                if (m_dDocP_Parcialidad == 0)
                {
                  data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["FechaPago"] = row["FechaPago"];
                  data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["MontoPago"] = row["Monto"];
                }
                else
                {
                  // For the second and later Pago, FechaPago and Monto must be convertible to
                  // DateTime and decimal, or the conversion throws and the catch below handles it.
                  var l_dFechaPago = Convert.ToDateTime(row["FechaPago"]);
                  decimal l_dMontoPago = Convert.ToDecimal(row["Monto"]);
                  // The folio is the parent UUID, a dash and the counter. With UUID "A" the second
                  // Pago gets "A-1" and the third "A-2".
                  var l_sFolioCFDIPadre = string.Format("{0}-{1}", m_dParcial_CFDPadreUUID, m_dDocP_Parcialidad);
                  // The ids are passed by reference, so whatever InsertGenericDOC leaves in them
                  // replaces the values used by this Pago and by later ones.
                  InsertGenericDOC(ref m_dDocP_IdGMaestra, ref m_dDocP_IdComprobante, m_dParcial_CFDPadreUUID, l_sFolioCFDIPadre, false, 0.0, 0.0, 0.0, "", "", true, l_dFechaPago, l_dMontoPago, "2.0", "", "");
                }

                // This is set after the branch so that a Pago handled through InsertGenericDOC
                // points to the id it returned. A first Pago keeps IdgMaestra.
                row["OperacionId"] = m_dDocP_IdGMaestra;
                // The Pago row is added before its children are read. This keeps the table's row
                // count, and so the keys of later Pago rows, in step with rowIdn.
                row.Table.Rows.Add(row);

                #region Loop DoctosRelacionados

                // Only direct children of the Pago are checked, by exact qualified name.
                // DoctoRelacionado and ImpuestosP are both handled in this single pass.
                foreach (System.Xml.XmlNode xNode2 in xNode.ChildNodes)
                {
                  if (xNode2.Name == supportedVersionPre + "DoctoRelacionado")
                  {

                    // The key follows the same count plus one rule. rowIdn2 then becomes the
                    // OperacionId of this document's tax rows.
                    int rowIdn2 = data.Tables["ComplementosPagosDoctoRelacionado"].Rows.Count + 1;
                    System.Data.DataRow row2 = data.Tables["ComplementosPagosDoctoRelacionado"].NewRow();

                    row2["CVE_ENC"] = rowIdn2;
                    row2["CVE_BLOQ"] = System.DBNull.Value;
                    row2["NUM_DOC"] = rowIdn2;
                    row2["FHA_ALTA"] = DateTime.Now;
                    row2["FHA_CAMBIO"] = System.DBNull.Value;
                    row2["USUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
                    row2["ULTIMOUSR"] = System.DBNull.Value;
                    row2["ACTUALIZADO"] = System.DBNull.Value;
                    row2["NUMDOCPADRE"] = 0;
                    row2["BLQPADRE"] = 0;
                    row2["CONT_ENC"] = 1;
                    // Each related document points to its Pago through the Pago's key.
                    row2["OperacionId"] = rowIdn;

                    foreach (System.Xml.XmlAttribute xAttrib2 in xNode2.Attributes)
                    {
                      switch (xAttrib2.Name.ToLower())
                      {
                        #region Campos Raiz

                        case "iddocumento":
                          // Only IdDocumento is trimmed. It is the value most likely to be matched
                          // against other documents' identifiers.
                          row2["IdDocumento"] = Convert.ToString(xAttrib2.Value).Trim();
                          break;
                        case "serie":
                          row2["Serie"] = xAttrib2.Value;
                          break;
                        case "folio":
                          row2["Folio"] = xAttrib2.Value;
                          break;
                        case "monedadr":
                          row2["MonedaDR"] = xAttrib2.Value;
                          break;
                        case "equivalenciadr":
                          // The EquivalenciaDR attribute is stored in the TipoCambioDR column.
                          row2["TipoCambioDR"] = xAttrib2.Value;
                          break;
                        case "numparcialidad":
                          row2["NumParcialidad"] = xAttrib2.Value;
                          break;
                        case "impsaldoant":
                          row2["ImpSaldoAnt"] = xAttrib2.Value;
                          break;
                        case "imppagado":
                          row2["ImpPagado"] = xAttrib2.Value;
                          break;
                        case "impsaldoinsoluto":
                          row2["ImpSaldoInsoluto"] = xAttrib2.Value;
                          break;
                        case "objetoimpdr":
                          row2["ObjetoImpDR"] = xAttrib2.Value;
                          break;
                          #endregion Campos Raiz
                      }
                    }
                    // The document row is added before its tax rows. The tax rows only need
                    // rowIdn2, but adding it first keeps the key sequence ordered by document.
                    row2.Table.Rows.Add(row2);

                    #region Loop nodos de Impuestos
                    // Only the ImpuestosDR child is examined. Any other child of the related
                    // document is ignored.
                    foreach (System.Xml.XmlNode xNode3 in xNode2.ChildNodes)
                    {
                      if (xNode3.Name == supportedVersionPre + "ImpuestosDR")
                      {
                        if (xNode3.HasChildNodes)
                        {
                          #region Loop nodo de retenciones
                          foreach (System.Xml.XmlNode xNode4 in xNode3.ChildNodes)
                          {
                            // RetencionesDR and TrasladosDR are both checked on each child of
                            // ImpuestosDR, so either one may appear, in any order.
                            if (xNode4.Name == supportedVersionPre + "RetencionesDR")
                            {
                              if (xNode4.HasChildNodes)
                              {
                                #region Loop detalle retenciones
                                // Every child of RetencionesDR becomes a retention row, with no
                                // check on its name.
                                foreach (System.Xml.XmlNode xNode5 in xNode4.ChildNodes)
                                {
                                  int rowIdn6 = data.Tables["ComplementosPagosRetencion"].Rows.Count;
                                  System.Data.DataRow row6 = data.Tables["ComplementosPagosRetencion"].NewRow();

                                  row6["CVE_ENC"] = rowIdn6 + 1;
                                  row6["CVE_BLOQ"] = System.DBNull.Value;
                                  row6["NUM_DOC"] = rowIdn6 + 1;
                                  row6["FHA_ALTA"] = DateTime.Now;
                                  row6["FHA_CAMBIO"] = System.DBNull.Value;
                                  row6["USUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
                                  row6["ULTIMOUSR"] = System.DBNull.Value;
                                  row6["ACTUALIZADO"] = System.DBNull.Value;
                                  row6["NUMDOCPADRE"] = 0;
                                  row6["BLQPADRE"] = 0;
                                  row6["CONT_ENC"] = 1;
                                  // Retention rows from both levels share one table. The value
                                  // "DR" marks rows whose OperacionId is a DoctoRelacionado key
                                  // rather than a Pago key.
                                  row6["OperacionId"] = rowIdn2;
                                  row6["Retencion"] = "DR";

                                  // Only the five DR-suffixed attributes are copied. The Impuesto
                                  // code is stored as it appears, unlike the payment-level rows
                                  // below, which map it to a name.
                                  foreach (System.Xml.XmlAttribute xAttrib6 in xNode5.Attributes)
                                  {
                                    switch (xAttrib6.Name.ToLower())
                                    {
                                      #region Campos Raiz

                                      case "basedr":
                                        row6["Base"] = xAttrib6.Value;
                                        break;
                                      case "impuestodr":
                                        row6["Impuesto"] = xAttrib6.Value;
                                        break;
                                      case "tipofactordr":
                                        row6["TipoFactor"] = xAttrib6.Value;
                                        break;
                                      case "tasaocuotadr":
                                        row6["TasaOCuota"] = xAttrib6.Value;
                                        break;
                                      case "importedr":
                                        row6["Importe"] = xAttrib6.Value;
                                        break;
                                        #endregion Campos Raiz
                                    }
                                  }
                                  row6.Table.Rows.Add(row6);
                                }
                                #endregion Loop detalle retenciones
                              }
                            }

                            #region traslados en doctorelacionado
                            // This check runs inside the same ImpuestosDR child loop as the
                            // retention check above.
                            if (xNode4.Name == supportedVersionPre + "TrasladosDR")
                            {
                              if (xNode4.HasChildNodes)
                              {
                                #region Loop detalle traslados
                                // As with retentions, every child of TrasladosDR becomes a
                                // transfer row without a name check.
                                foreach (System.Xml.XmlNode xNode5 in xNode4.ChildNodes)
                                {
                                  int rowIdn7 = data.Tables["ComplementosPagosTraslado"].Rows.Count;
                                  System.Data.DataRow row7 = data.Tables["ComplementosPagosTraslado"].NewRow();

                                  row7["CVE_ENC"] = rowIdn7 + 1;
                                  row7["CVE_BLOQ"] = System.DBNull.Value;
                                  row7["NUM_DOC"] = rowIdn7 + 1;
                                  row7["FHA_ALTA"] = DateTime.Now;
                                  row7["FHA_CAMBIO"] = System.DBNull.Value;
                                  row7["USUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
                                  row7["ULTIMOUSR"] = System.DBNull.Value;
                                  row7["ACTUALIZADO"] = System.DBNull.Value;
                                  row7["NUMDOCPADRE"] = 0;
                                  row7["BLQPADRE"] = 0;
                                  row7["CONT_ENC"] = 1;
                                  row7["OperacionId"] = rowIdn2;
                                  // "DR" marks transfer rows that point to a related document key.
                                  // Payment-level rows use "P" in the same table.
                                  row7["Traslado"] = "DR";

                                  foreach (System.Xml.XmlAttribute xAttrib7 in xNode5.Attributes)
                                  {
                                    switch (xAttrib7.Name.ToLower())
                                    {
                                      #region Campos Raiz

                                      case "basedr":
                                        row7["Base"] = xAttrib7.Value;
                                        break;
                                      case "impuestodr":
                                        row7["Impuesto"] = xAttrib7.Value;
                                        break;
                                      case "tipofactordr":
                                        row7["TipoFactor"] = xAttrib7.Value;
                                        break;
                                      case "tasaocuotadr":
                                        row7["TasaOCuota"] = xAttrib7.Value;
                                        break;
                                      case "importedr":
                                        row7["Importe"] = xAttrib7.Value;
                                        break;
                                        #endregion Campos Raiz
                                    }
                                  }
                                  row7.Table.Rows.Add(row7);
                                }
                                #endregion Loop detalle traslados
                              }
                            }
                            #endregion traslados en doctorelacionado
                          }
                          #endregion Loop nodo de retenciones
                        }
                      }
                    }
                    #endregion Loop nodo de impuestos

                  }

                  // Payment-level taxes are read from the Pago's direct ImpuestosP child, apart
                  // from any DoctoRelacionado. An ImpuestosP with no children adds nothing.
                  if (xNode2.Name == supportedVersionPre + "ImpuestosP" && xNode2.HasChildNodes)
                  {
                    foreach (System.Xml.XmlNode xNode3 in xNode2.ChildNodes)
                    {
                      if (xNode3.Name == supportedVersionPre + "RetencionesP" && xNode3.HasChildNodes)
                      {
                        // Every child of RetencionesP is taken as a retention, with no name check,
                        // unlike the TrasladoP filter further down.
                        foreach (System.Xml.XmlNode xNode4 in xNode3.ChildNodes)
                        {
                          int rowIdn6 = data.Tables["ComplementosPagosRetencion"].Rows.Count;
                          System.Data.DataRow row6 = data.Tables["ComplementosPagosRetencion"].NewRow();

                          row6["CVE_ENC"] = rowIdn6 + 1;
                          row6["CVE_BLOQ"] = System.DBNull.Value;
                          row6["NUM_DOC"] = rowIdn6 + 1;
                          row6["FHA_ALTA"] = DateTime.Now;
                          row6["FHA_CAMBIO"] = System.DBNull.Value;
                          row6["USUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
                          row6["ULTIMOUSR"] = System.DBNull.Value;
                          row6["ACTUALIZADO"] = System.DBNull.Value;
                          row6["NUMDOCPADRE"] = 0;
                          row6["BLQPADRE"] = 0;
                          row6["CONT_ENC"] = 1;
                          // Payment-level retentions point to the Pago's key, and the value "P"
                          // tells them apart from document-level rows.
                          row6["OperacionId"] = rowIdn;
                          row6["Retencion"] = "P";

                          foreach (System.Xml.XmlAttribute xAttrib6 in xNode4.Attributes)
                          {
                            switch (xAttrib6.Name.ToLower())
                            {
                              #region Campos Raiz

                              case "impuestop":
                                // Codes 001, 002 and 003 are stored as ISR, IVA and IEPS. Any
                                // other code leaves the Impuesto column at its default.
                                switch (xAttrib6.Value.ToString())
                                {
                                  case "001":
                                    row6["Impuesto"] = "ISR";
                                    break;
                                  case "002":
                                    row6["Impuesto"] = "IVA";
                                    break;
                                  case "003":
                                    row6["Impuesto"] = "IEPS";
                                    break;
                                }
                                break;
                              case "importep":
                                row6["Importe"] = xAttrib6.Value;
                                break;
                                #endregion Campos Raiz
                            }
                          }
                          row6.Table.Rows.Add(row6);
                        }
                      }

                      if (xNode3.Name == supportedVersionPre + "TrasladosP" && xNode3.HasChildNodes)
                      {
                        foreach (System.Xml.XmlNode xNode4 in xNode3.ChildNodes)
                        {
                          // Only children named TrasladoP become transfer rows here. Other
                          // children of TrasladosP are skipped.
                          if (xNode4.Name == supportedVersionPre + "TrasladoP")
                          {
                            int rowIdn7 = data.Tables["ComplementosPagosTraslado"].Rows.Count;
                            System.Data.DataRow row7 = data.Tables["ComplementosPagosTraslado"].NewRow();

                            row7["CVE_ENC"] = rowIdn7 + 1;
                            row7["CVE_BLOQ"] = System.DBNull.Value;
                            row7["NUM_DOC"] = rowIdn7 + 1;
                            row7["FHA_ALTA"] = DateTime.Now;
                            row7["FHA_CAMBIO"] = System.DBNull.Value;
                            row7["USUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
                            row7["ULTIMOUSR"] = System.DBNull.Value;
                            row7["ACTUALIZADO"] = System.DBNull.Value;
                            row7["NUMDOCPADRE"] = 0;
                            row7["BLQPADRE"] = 0;
                            row7["CONT_ENC"] = 1;
                            // Payment-level transfers point to the Pago's key, the same way
                            // payment-level retentions do.
                            row7["OperacionId"] = rowIdn;
                            row7["Traslado"] = "P";

                            foreach (System.Xml.XmlAttribute xAttrib6 in xNode4.Attributes)
                            {
                              switch (xAttrib6.Name.ToLower())
                              {
                                #region Campos Raiz

                                case "impuestop":
                                  switch (xAttrib6.Value.ToString())
                                  {
                                    case "001":
                                      row7["Impuesto"] = "ISR";
                                      break;
                                    case "002":
                                      row7["Impuesto"] = "IVA";
                                      break;
                                    case "003":
                                      row7["Impuesto"] = "IEPS";
                                      break;
                                  }
                                  break;
                                case "importep":
                                  row7["Importe"] = xAttrib6.Value;
                                  break;
                                case "tipofactorp":
                                  row7["TipoFactor"] = xAttrib6.Value;
                                  break;
                                case "tasaocuotap":
                                  row7["TasaOCuota"] = xAttrib6.Value;
                                  break;
                                case "basep":
                                  row7["Base"] = xAttrib6.Value;
                                  break;
                                  #endregion Campos Raiz
                              }
                            }
                            row7.Table.Rows.Add(row7);
                          }
                        }
                      }
                    }
                  }
                }
                #endregion Loop DoctosRelacionados
                // Incremented after each Pago, whatever its children. Every Pago after the first
                // in this element therefore goes through InsertGenericDOC.
                m_dDocP_Parcialidad++;
              }
              #endregion Loop de Pagos
            }
          }
        }
      }
      catch (Exception exc)
      {
        // Callers receive a plain Exception carrying only the original message. The original
        // exception type, stack trace and inner exception are not passed on.
        throw new Exception(exc.Message);
      }

    }
  }
}
