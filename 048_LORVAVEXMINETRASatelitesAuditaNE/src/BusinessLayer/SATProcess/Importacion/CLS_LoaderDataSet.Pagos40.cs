/*
 * Reads the payment complements of a 4.0 comprobante into the loader's DataSet, turning the XML
 * under each accepted complement element into rows of ComplementosPagosTotales,
 * ComplementosPagosPago, ComplementosPagosDoctoRelacionado, ComplementosPagosRetencion and
 * ComplementosPagosTraslado. Each new row gets a key equal to its table's row count plus one, and
 * child rows point to their parent through OperacionId, so parents are always added before their
 * children, in document order. Payment-level and related-document tax rows share the same two
 * tables and are told apart by a P or DR marker. The first payment's date and amount are copied
 * onto the last gMaestra row, while each further payment is passed to InsertGenericDOC, which
 * receives the operation ids by reference.
 */
using System;
using System.Data;
using System.Xml;
using LORVAVEX.EVRERA;
using static LORVAVEX.EVRERA.GLOBAL;
using Comprobante40 = CFDlibSerializer.Entities.Cfd40.Comprobante;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
  public partial class CLS_LoaderDataSet
  {
    /// <summary>
    /// Takes a parsed comprobante plus the ids of its gMaestra row and comprobante, appends rows to
    /// the shared data tables and returns nothing. If Complemento.Any is null or empty, nothing is
    /// written. The audit columns (FHA_ALTA, USUARIO and the null or zero fields) are filled the
    /// same way on every row, with the login read from gUsuario.
    /// </summary>
    private void Load_ComplementosPagos40(Comprobante40 Comprobante40, int IdgMaestra, int IdComprobante)
    {
      try
      {
        // Each row variable is reused for every element of its kind, and each iteration assigns a
        // fresh NewRow before filling it.
        DataRow rowComplementosPagosTotales;
        DataRow rowComplementosPagosPago;
        DataRow rowComplementosPagosDoctoRelacionado;
        DataRow rowRetencion;
        DataRow rowTraslado;
        // UUID of the comprobante's gMaestra row, used to build the SerFolio of additional
        // payments.
        string strAMBINT_UUID;

        // These ids are passed by reference, so InsertGenericDOC can replace them, and Pago rows
        // store whatever intOperacionId holds after that call.
        int intOperacionId;
        int intOperacionIdPago;
        // Counts the Pago elements within one complement: 0 marks the first payment, and later
        // values become the SerFolio suffix.
        short intcont = 0;
        string strNameNode;
        // A complement is accepted when its prefix is contained in this text; an unprefixed
        // complement also passes, because every string contains the empty string.
        string cPago = "pago20";


        if (Comprobante40.Complemento.Any != null && Comprobante40.Complemento.Any.Length > 0)
        {
          foreach (XmlElement complemento in Comprobante40.Complemento.Any)
          {
            string strPrefixpago;
            strPrefixpago = complemento.Prefix;
            if (cPago.Contains(strPrefixpago))
            {
              // pago
              if (strPrefixpago != "")
              {
                // Element names are compared as qualified names, so the prefix and a colon are put
                // in front; for example, prefix pago20 gives pago20:Totales, and with no prefix
                // the bare local name is used.
                strPrefixpago = strPrefixpago + ":";
              }
              else
              {
                strPrefixpago = "";
              }
              // GetElementsByTagName searches all descendants of the complement, so each Totales
              // element anywhere below it yields one row.
              XmlNodeList list_pagos40LE = complemento.GetElementsByTagName(strPrefixpago + "Totales");
              if (list_pagos40LE.Count == 0)
              {
                list_pagos40LE = complemento.GetElementsByTagName(strPrefixpago + "Totales");
              }
              // Reset for each complement: the operation ids start again from the method arguments
              // and the payment counter from zero.
              intOperacionId = IdgMaestra;
              intOperacionIdPago = IdComprobante;
              intcont = 0;
              // A complement with no Totales element writes no Totales row but still goes on to
              // process its payments.
              foreach (XmlNode node in list_pagos40LE)
              {
                // The key is the table's current row count plus one; for example, 5 existing rows
                // give CVE_ENC and NUM_DOC 6. Keys stay unique only while rows are only ever
                // appended to the table.
                int IntIndex = data.Tables["ComplementosPagosTotales"].Rows.Count;
                rowComplementosPagosTotales = data.Tables["ComplementosPagosTotales"].NewRow();
                rowComplementosPagosTotales["CVE_ENC"] = IntIndex + 1;
                rowComplementosPagosTotales["CVE_BLOQ"] = DBNull.Value;
                rowComplementosPagosTotales["NUM_DOC"] = IntIndex + 1;
                // FHA_ALTA takes the local time at the moment each row is built, so rows from one
                // load can carry slightly different times.
                rowComplementosPagosTotales["FHA_ALTA"] = DateTime.Now;
                rowComplementosPagosTotales["FHA_CAMBIO"] = DBNull.Value;
                rowComplementosPagosTotales["USUARIO"] = gUsuario.Login;
                rowComplementosPagosTotales["ULTIMOUSR"] = DBNull.Value;
                rowComplementosPagosTotales["ACTUALIZADO"] = DBNull.Value;
                rowComplementosPagosTotales["NUMDOCPADRE"] = 0;
                rowComplementosPagosTotales["BLQPADRE"] = 0;
                rowComplementosPagosTotales["CONT_ENC"] = 1;
                // Totales rows link to the gMaestra id passed in, not to a Pago row.
                rowComplementosPagosTotales["OperacionId"] = intOperacionId;
                foreach (XmlAttribute attrib in node.Attributes)
                {
                  // Attribute names are lowered so matching ignores case. Attributes with no case
                  // here are ignored, and their columns keep the row's default. Values are stored
                  // as the raw attribute text.
                  strNameNode = attrib.Name.ToLower();
                  switch (strNameNode)
                  {
                    case "totalretencionesiva":
                      rowComplementosPagosTotales["TotalRetencionesIVA"] = attrib.Value;
                      break;
                    case "totalretencionesisr":
                      rowComplementosPagosTotales["TotalRetencionesISR"] = attrib.Value;
                      break;


                    case "totalretencionesieps":
                      rowComplementosPagosTotales["TotalRetencionesIEPS"] = attrib.Value;
                      break;
                    case "totaltrasladosbaseiva16":
                      rowComplementosPagosTotales["TotalTrasladosBaseIVA16"] = attrib.Value;
                      break;
                    case "totaltrasladosimpuestoiva16":
                      rowComplementosPagosTotales["TotalTrasladosImpuestoIVA16"] = attrib.Value;
                      break;
                    case "totaltrasladosbaseiva8":
                      rowComplementosPagosTotales["TotalTrasladosBaseIVA8"] = attrib.Value;
                      break;
                    case "totaltrasladosimpuestoiva8":
                      rowComplementosPagosTotales["TotalTrasladosImpuestoIVA8"] = attrib.Value;
                      break;
                    case "totaltrasladosbaseiva0":
                      rowComplementosPagosTotales["TotalTrasladosBaseIVA0"] = attrib.Value;
                      break;
                    case "totaltrasladosimpuestoiva0":
                      rowComplementosPagosTotales["TotalTrasladosImpuestoIVA0"] = attrib.Value;
                      break;
                    case "totaltrasladosbaseivaexento":
                      rowComplementosPagosTotales["TotalTrasladosBaseIVAExento"] = attrib.Value;
                      break;
                    case "montototalpagos":
                      rowComplementosPagosTotales["MontoTotalPagos"] = attrib.Value;
                      break;

                  }
                }

                // Row.Table is the table the row was created from, so this adds the row to
                // ComplementosPagosTotales.
                rowComplementosPagosTotales.Table.Rows.Add(rowComplementosPagosTotales);
              }

              // ComplementosPagosPago
              XmlNodeList list_pagos40LE_Pago = complemento.GetElementsByTagName(strPrefixpago + "Pago");
              if (list_pagos40LE_Pago.Count == 0)
              {
                list_pagos40LE_Pago = complemento.GetElementsByTagName(strPrefixpago + "Pago");
              }
              // IdgMaestra is treated as a one-based position in gMaestra, so id 1 reads row 0; an
              // id past the row count throws, and the catch below rethrows it.
              strAMBINT_UUID = data.Tables["gMaestra"].Rows[IdgMaestra - 1]["UUID"].ToString();
              // A complement with no Pago element leaves gMaestra unchanged and never calls
              // InsertGenericDOC.
              foreach (XmlNode node in list_pagos40LE_Pago)
              {
                // Unlike the other tables, the plus one is folded into intIndex. The same value is
                // the key that DoctoRelacionado rows and payment-level tax rows store as
                // OperacionId.
                int intIndex = data.Tables["ComplementosPagosPago"].Rows.Count + 1;
                rowComplementosPagosPago = data.Tables["ComplementosPagosPago"].NewRow();
                rowComplementosPagosPago["CVE_ENC"] = intIndex;
                rowComplementosPagosPago["CVE_BLOQ"] = DBNull.Value;
                rowComplementosPagosPago["NUM_DOC"] = intIndex;
                rowComplementosPagosPago["FHA_ALTA"] = DateTime.Now;
                rowComplementosPagosPago["FHA_CAMBIO"] = DBNull.Value;
                rowComplementosPagosPago["USUARIO"] = gUsuario.Login;
                rowComplementosPagosPago["ULTIMOUSR"] = DBNull.Value;
                rowComplementosPagosPago["ACTUALIZADO"] = DBNull.Value;
                rowComplementosPagosPago["NUMDOCPADRE"] = 0;
                rowComplementosPagosPago["BLQPADRE"] = 0;
                rowComplementosPagosPago["CONT_ENC"] = 1;
                // Version is fixed at 2.0 for every payment row.
                rowComplementosPagosPago["Version"] = "2.0";

                foreach (XmlAttribute attrib in node.Attributes)
                {
                  strNameNode = attrib.Name.ToLower();
                  switch (strNameNode)
                  {
                    case "fechapago":
                      rowComplementosPagosPago["FechaPago"] = attrib.Value;
                      break;
                    case "formadepagop":
                      rowComplementosPagosPago["FormaDePagoP"] = attrib.Value;
                      break;
                    case "monedap":
                      rowComplementosPagosPago["MonedaP"] = attrib.Value;
                      break;
                    case "tipocambiop":
                      rowComplementosPagosPago["TipoCambioP"] = attrib.Value;
                      break;
                    case "monto":
                      rowComplementosPagosPago["Monto"] = attrib.Value;
                      break;
                    case "numoperacion":
                      rowComplementosPagosPago["NumOperacion"] = attrib.Value;
                      break;
                    case "rfcemisorctaord":
                      rowComplementosPagosPago["RfcEmisorCtaOrd"] = attrib.Value;
                      break;
                    case "nombancoordext":
                      rowComplementosPagosPago["NomBancoOrdExt"] = attrib.Value;
                      break;
                    case "ctaordenante":
                      rowComplementosPagosPago["CtaOrdenante"] = attrib.Value;
                      break;
                    case "rfcemisorctaben":
                      rowComplementosPagosPago["RfcEmisorCtaBen"] = attrib.Value;
                      break;
                    case "ctabeneficiario":
                      rowComplementosPagosPago["CtaBeneficiario"] = attrib.Value;
                      break;
                    case "tipocadpago":
                      rowComplementosPagosPago["TipoCadPago"] = attrib.Value;
                      break;
                    case "certpago":
                      rowComplementosPagosPago["CertPago"] = attrib.Value;
                      break;
                    case "cadpago":
                      rowComplementosPagosPago["CadPago"] = attrib.Value;
                      break;
                    case "sellopago":
                      rowComplementosPagosPago["SelloPago"] = attrib.Value;
                      break;
                  }
                }
                DateTime FechaPago;
                decimal Monto;
                // The first payment of the complement is summarised on the last gMaestra row,
                // found by row count rather than by IdgMaestra.
                if (intcont == 0)
                {
                  // Copies the values already placed on the Pago row, so a payment without
                  // FechaPago or Monto copies the row's default value instead.
                  data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["FechaPago"] = rowComplementosPagosPago["FechaPago"];
                  data.Tables["gMaestra"].Rows[data.Tables["gMaestra"].Rows.Count - 1]["MontoPago"] = rowComplementosPagosPago["Monto"];
                }
                else
                {
                  // Every later payment must carry a FechaPago and a Monto that convert to
                  // DateTime and decimal, otherwise the conversion throws and the whole load
                  // fails.
                  FechaPago = Convert.ToDateTime(rowComplementosPagosPago["FechaPago"]);
                  Monto = Convert.ToDecimal(rowComplementosPagosPago["Monto"]);
                  string SerFolio;
                  // Example: UUID ABC and the third payment (intcont 2) give SerFolio ABC-2, so
                  // each additional payment gets its own folio under the same UUID.
                  SerFolio = string.Format("{0}-{1}", strAMBINT_UUID, intcont);
                  InsertGenericDOC(ref intOperacionId, ref intOperacionIdPago, strAMBINT_UUID, SerFolio, false, 0d, 0d, 0d, "", "", true, FechaPago, Monto, "2.0", "", "");
                }
                // Set after the InsertGenericDOC call so the row stores the possibly updated
                // intOperacionId; the first payment stores IdgMaestra.
                rowComplementosPagosPago["OperacionId"] = intOperacionId;
                // The Pago row is added before its children, so its intIndex key already exists
                // when they refer to it.
                rowComplementosPagosPago.Table.Rows.Add(rowComplementosPagosPago);

                // Only direct children of Pago are examined: DoctoRelacionado and ImpuestosP are
                // handled in the same pass, and any other child is skipped.
                foreach (XmlNode nodepp in node.ChildNodes)
                {
                  if (nodepp.Name == strPrefixpago + "DoctoRelacionado")
                  {
                    // Key is the row count plus one, the same value the tax rows below store as
                    // their OperacionId.
                    int intIndexDR = data.Tables["ComplementosPagosDoctoRelacionado"].Rows.Count + 1;
                    rowComplementosPagosDoctoRelacionado = data.Tables["ComplementosPagosDoctoRelacionado"].NewRow();
                    rowComplementosPagosDoctoRelacionado["CVE_ENC"] = intIndexDR;
                    rowComplementosPagosDoctoRelacionado["CVE_BLOQ"] = DBNull.Value;
                    rowComplementosPagosDoctoRelacionado["NUM_DOC"] = intIndexDR;
                    rowComplementosPagosDoctoRelacionado["FHA_ALTA"] = DateTime.Now;
                    rowComplementosPagosDoctoRelacionado["FHA_CAMBIO"] = DBNull.Value;
                    rowComplementosPagosDoctoRelacionado["USUARIO"] = gUsuario.Login;
                    rowComplementosPagosDoctoRelacionado["ULTIMOUSR"] = DBNull.Value;
                    rowComplementosPagosDoctoRelacionado["ACTUALIZADO"] = DBNull.Value;
                    rowComplementosPagosDoctoRelacionado["NUMDOCPADRE"] = 0;
                    rowComplementosPagosDoctoRelacionado["BLQPADRE"] = 0;
                    rowComplementosPagosDoctoRelacionado["CONT_ENC"] = 1;
                    // Links the related document to its Pago row through that row's key.
                    rowComplementosPagosDoctoRelacionado["OperacionId"] = intIndex;

                    foreach (XmlAttribute atrd_dr in nodepp.Attributes)
                    {
                      strNameNode = atrd_dr.Name.ToLower();
                      switch (strNameNode)
                      {
                        case "iddocumento":
                          // IdDocumento is trimmed, unlike the other attributes, so surrounding
                          // spaces never reach the stored identifier.
                          rowComplementosPagosDoctoRelacionado["IdDocumento"] = Convert.ToString(atrd_dr.Value).Trim();
                          break;
                        case "serie":
                          rowComplementosPagosDoctoRelacionado["Serie"] = atrd_dr.Value;
                          break;
                        case "folio":
                          rowComplementosPagosDoctoRelacionado["Folio"] = atrd_dr.Value;
                          break;
                        case "monedadr":
                          rowComplementosPagosDoctoRelacionado["MonedaDR"] = atrd_dr.Value;
                          break;
                        case "equivalenciadr":
                          // The EquivalenciaDR attribute is stored in the TipoCambioDR column.
                          rowComplementosPagosDoctoRelacionado["TipoCambioDR"] = atrd_dr.Value;
                          break;
                        case "numparcialidad":
                          rowComplementosPagosDoctoRelacionado["NumParcialidad"] = atrd_dr.Value;
                          break;
                        case "impsaldoant":
                          rowComplementosPagosDoctoRelacionado["ImpSaldoAnt"] = atrd_dr.Value;
                          break;
                        case "imppagado":
                          rowComplementosPagosDoctoRelacionado["ImpPagado"] = atrd_dr.Value;
                          break;
                        case "impsaldoinsoluto":
                          rowComplementosPagosDoctoRelacionado["ImpSaldoInsoluto"] = atrd_dr.Value;
                          break;
                        case "objetoimpdr":
                          rowComplementosPagosDoctoRelacionado["ObjetoImpDR"] = atrd_dr.Value;
                          break;
                      }
                    }
                    // Added before its tax rows, which point to it through intIndexDR.
                    rowComplementosPagosDoctoRelacionado.Table.Rows.Add(rowComplementosPagosDoctoRelacionado);

                    foreach (XmlNode nodepd in nodepp.ChildNodes)
                    {
                      // Related-document taxes sit under ImpuestosDR, then under RetencionesDR or
                      // TrasladosDR; the HasChildNodes checks skip empty containers.
                      if (nodepd.Name == strPrefixpago + "ImpuestosDR" && nodepd.HasChildNodes == true)
                      {
                        foreach (XmlNode nodedr in nodepd.ChildNodes)
                        {
                          if (nodedr.Name == strPrefixpago + "RetencionesDR" && nodedr.HasChildNodes == true) //DR
                          {
                            // Each child of RetencionesDR becomes one retention row, with no check
                            // of its name.
                            foreach (XmlNode nodere in nodedr.ChildNodes)
                            {
                              // The key counts DR and P rows together, since both kinds share this
                              // table.
                              int intIndexR = data.Tables["ComplementosPagosRetencion"].Rows.Count;
                              rowRetencion = data.Tables["ComplementosPagosRetencion"].NewRow();
                              rowRetencion["CVE_ENC"] = intIndexR + 1;
                              rowRetencion["CVE_BLOQ"] = DBNull.Value;
                              rowRetencion["NUM_DOC"] = intIndexR + 1;
                              rowRetencion["FHA_ALTA"] = DateTime.Now;
                              rowRetencion["FHA_CAMBIO"] = DBNull.Value;
                              rowRetencion["USUARIO"] = gUsuario.Login;
                              rowRetencion["ULTIMOUSR"] = DBNull.Value;
                              rowRetencion["ACTUALIZADO"] = DBNull.Value;
                              rowRetencion["NUMDOCPADRE"] = 0;
                              rowRetencion["BLQPADRE"] = 0;
                              rowRetencion["CONT_ENC"] = 1;
                              // DR retentions point to the DoctoRelacionado key, and the DR marker
                              // tells readers of this shared table which parent table that key
                              // belongs to.
                              rowRetencion["OperacionId"] = intIndexDR;
                              rowRetencion["Retencion"] = "DR";
                              foreach (XmlAttribute atrre in nodere.Attributes)
                              {
                                strNameNode = atrre.Name.ToLower();
                                switch (strNameNode)
                                {
                                  case "basedr":
                                    rowRetencion["Base"] = atrre.Value;
                                    break;
                                  case "impuestodr":
                                    // The tax code is stored as written, unlike payment-level
                                    // rows, where the code is turned into a name.
                                    rowRetencion["Impuesto"] = atrre.Value;
                                    break;
                                  case "tipofactordr":
                                    rowRetencion["TipoFactor"] = atrre.Value;
                                    break;
                                  case "tasaocuotadr":
                                    rowRetencion["TasaOCuota"] = atrre.Value;
                                    break;
                                  case "importedr":
                                    rowRetencion["Importe"] = atrre.Value;
                                    break;
                                }
                              }
                              rowRetencion.Table.Rows.Add(rowRetencion);
                            }
                          }
                          if (nodedr.Name == strPrefixpago + "TrasladosDR" && nodedr.HasChildNodes == true) //DR
                          {
                            // Each child of TrasladosDR becomes one transfer row, with no check of
                            // its name.
                            foreach (XmlNode nodetr in nodedr.ChildNodes)
                            {
                              int intIndexT = data.Tables["ComplementosPagosTraslado"].Rows.Count;
                              rowTraslado = data.Tables["ComplementosPagosTraslado"].NewRow();
                              rowTraslado["CVE_ENC"] = intIndexT + 1;
                              rowTraslado["CVE_BLOQ"] = DBNull.Value;
                              rowTraslado["NUM_DOC"] = intIndexT + 1;
                              rowTraslado["FHA_ALTA"] = DateTime.Now;
                              rowTraslado["FHA_CAMBIO"] = DBNull.Value;
                              rowTraslado["USUARIO"] = gUsuario.Login;
                              rowTraslado["ULTIMOUSR"] = DBNull.Value;
                              rowTraslado["ACTUALIZADO"] = DBNull.Value;
                              rowTraslado["NUMDOCPADRE"] = 0;
                              rowTraslado["BLQPADRE"] = 0;
                              rowTraslado["CONT_ENC"] = 1;
                              // Keyed to the DoctoRelacionado row, like the DR retentions above.
                              rowTraslado["OperacionId"] = intIndexDR;
                              rowTraslado["Traslado"] = "DR";
                              foreach (XmlAttribute atrtr in nodetr.Attributes)
                              {
                                strNameNode = atrtr.Name.ToLower();
                                switch (strNameNode)
                                {
                                  case "basedr":
                                    rowTraslado["Base"] = atrtr.Value;
                                    break;
                                  case "impuestodr":
                                    rowTraslado["Impuesto"] = atrtr.Value;
                                    break;
                                  case "tipofactordr":
                                    rowTraslado["TipoFactor"] = atrtr.Value;
                                    break;
                                  case "tasaocuotadr":
                                    rowTraslado["TasaOCuota"] = atrtr.Value;
                                    break;
                                  case "importedr":
                                    rowTraslado["Importe"] = atrtr.Value;
                                    break;

                                }
                              }
                              rowTraslado.Table.Rows.Add(rowTraslado);
                            }
                          }
                        }
                      }
                    }
                  }

                  // Payment-level taxes are direct children of Pago, so this test runs on the same
                  // child node as the DoctoRelacionado check.
                  if (nodepp.Name == strPrefixpago + "ImpuestosP" && nodepp.HasChildNodes == true)
                  {
                    foreach (XmlNode nodedr in nodepp.ChildNodes)
                    {
                      if (nodedr.Name == strPrefixpago + "RetencionesP" && nodedr.HasChildNodes == true) //RP
                      {
                        foreach (XmlNode nodere in nodedr.ChildNodes)
                        {
                          int intIndexR = data.Tables["ComplementosPagosRetencion"].Rows.Count;
                          rowRetencion = data.Tables["ComplementosPagosRetencion"].NewRow();
                          rowRetencion["CVE_ENC"] = intIndexR + 1;
                          rowRetencion["CVE_BLOQ"] = DBNull.Value;
                          rowRetencion["NUM_DOC"] = intIndexR + 1;
                          rowRetencion["FHA_ALTA"] = DateTime.Now;
                          rowRetencion["FHA_CAMBIO"] = DBNull.Value;
                          rowRetencion["USUARIO"] = gUsuario.Login;
                          rowRetencion["ULTIMOUSR"] = DBNull.Value;
                          rowRetencion["ACTUALIZADO"] = DBNull.Value;
                          rowRetencion["NUMDOCPADRE"] = 0;
                          rowRetencion["BLQPADRE"] = 0;
                          rowRetencion["CONT_ENC"] = 1;
                          // P retentions point to the Pago key intIndex and are marked P in the
                          // same table that holds the DR retentions.
                          rowRetencion["OperacionId"] = intIndex;
                          rowRetencion["Retencion"] = "P";
                          foreach (XmlAttribute atrre in nodere.Attributes)
                          {
                            strNameNode = atrre.Name.ToLower();
                            switch (strNameNode)
                            {
                              // Only the tax code and the amount are read for payment-level
                              // retentions.
                              case "impuestop":
                                strNameNode = atrre.Value.ToString();
                                // Codes 001, 002 and 003 are stored as ISR, IVA and IEPS; any
                                // other code leaves Impuesto at the row's default.
                                switch (strNameNode)
                                {
                                  case "001":
                                    rowRetencion["Impuesto"] = "ISR";
                                    break;
                                  case "002":
                                    rowRetencion["Impuesto"] = "IVA";
                                    break;
                                  case "003":
                                    rowRetencion["Impuesto"] = "IEPS";
                                    break;
                                }
                                break;
                              case "importep":
                                rowRetencion["Importe"] = atrre.Value;
                                break;
                            }
                          }
                          rowRetencion.Table.Rows.Add(rowRetencion);
                        }
                      }
                      if (nodedr.Name == strPrefixpago + "TrasladosP" && nodedr.HasChildNodes == true) //TP
                      {
                        foreach (XmlNode nodetr in nodedr.ChildNodes)
                        {
                          // Unlike RetencionesP, children of TrasladosP are taken only when named
                          // TrasladoP with the same prefix.
                          if (nodetr.Name == strPrefixpago + "TrasladoP")
                          {
                            // Shares its key sequence with the DR transfers in the same table.
                            int intIndexT = data.Tables["ComplementosPagosTraslado"].Rows.Count;
                            rowTraslado = data.Tables["ComplementosPagosTraslado"].NewRow();
                            rowTraslado["CVE_ENC"] = intIndexT + 1;
                            rowTraslado["CVE_BLOQ"] = DBNull.Value;
                            rowTraslado["NUM_DOC"] = intIndexT + 1;
                            rowTraslado["FHA_ALTA"] = DateTime.Now;
                            rowTraslado["FHA_CAMBIO"] = DBNull.Value;
                            rowTraslado["USUARIO"] = gUsuario.Login;
                            rowTraslado["ULTIMOUSR"] = DBNull.Value;
                            rowTraslado["ACTUALIZADO"] = DBNull.Value;
                            rowTraslado["NUMDOCPADRE"] = 0;
                            rowTraslado["BLQPADRE"] = 0;
                            rowTraslado["CONT_ENC"] = 1;
                            // Keyed to the Pago row and marked P, like the payment-level
                            // retentions.
                            rowTraslado["OperacionId"] = intIndex;
                            rowTraslado["Traslado"] = "P";

                            foreach (XmlAttribute atrtr in nodetr.Attributes)
                            {
                              strNameNode = atrtr.Name.ToLower();
                              switch (strNameNode)
                              {
                                case "impuestop":
                                  strNameNode = atrtr.Value.ToString();
                                  switch (strNameNode)
                                  {
                                    case "001":
                                      rowTraslado["Impuesto"] = "ISR";
                                      break;
                                    case "002":
                                      rowTraslado["Impuesto"] = "IVA";
                                      break;
                                    case "003":
                                      rowTraslado["Impuesto"] = "IEPS";
                                      break;
                                  }
                                  break;
                                case "importep":
                                  rowTraslado["Importe"] = atrtr.Value;
                                  break;
                                case "tipofactorp":
                                  rowTraslado["TipoFactor"] = atrtr.Value;
                                  break;
                                case "tasaocuotap":
                                  rowTraslado["TasaOCuota"] = atrtr.Value;
                                  break;
                                case "basep":
                                  rowTraslado["Base"] = atrtr.Value;
                                  break;
                              }
                            }
                            rowTraslado.Table.Rows.Add(rowTraslado);
                          }
                        }
                      }
                    }

                  }
                }
                // Counted after all children are processed, so the next Pago is handled as an
                // additional payment.
                intcont++;
              }
            }
          }
        }
      }
      catch (Exception e)
      {
        // The new exception keeps only the message text of the original failure.
        throw new Exception(e.Message);
      }
    }
  }
}
