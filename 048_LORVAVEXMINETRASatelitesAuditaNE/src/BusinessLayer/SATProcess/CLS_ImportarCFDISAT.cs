/*
 * Runs a manual test import of one CFDI XML file chosen in a small modal form that ShowFormTest
 * builds in code. GenericButton_Click checks the form's inputs and packs them as
 * "file|logFolder|messages|log", and test_overwrite splits that string apart. test_overwrite loads
 * the configuration, validates and parses the file as version 3.3 or an earlier version, and
 * gathers taxes, payments, foreign-trade data and payroll entries. It saves the result through
 * Save2, either once or once per payment or payroll entry. On error it moves the file to an error
 * folder, writes a log entry for every file, and then updates the additional book datasets.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
  using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
  using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
  using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
  using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
  using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
  using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
  using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
  using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
  using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos;
  using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
  using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Nomina;
  using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
  using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
  using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
  using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
  using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2;
  using LORVAVEX.EVRERA.Classes;
  using LORVAVEX.EVRERA.GLOBAL;
  using System;
  using System.Collections.Generic;
  using System.Data;
  using System.IO;
  using System.Windows.Forms;
  using CFDLib.Entities;
  using Nomina12Entity = CFDLib.Entities.Complementos.Nomina12.NominaEntity;

  internal partial class CLS_ImportarCFDISAT
  {
    /// <summary>
    /// The XMLFile_ argument is replaced by the path chosen in the form, so only that file is
    /// processed. If the form returns an empty string, the method ends before any log entry or
    /// message.
    /// </summary>
    public void test_overwrite(string XMLFile_)
    {
      // this_p is passed to GetAddendanumOrden and replaced by its result, which may be null; the
      // 3.3 branch checks for null before writing the NumOrden log.
      CLS_AddendaNumOrden_Info this_p = new CLS_AddendaNumOrden_Info();
      CLS_ValesDeDespensa_Info _vales = new CLS_ValesDeDespensa_Info();
      CLS_EstadoDeCuentaCombustibleInfo _estadoDeCta = new CLS_EstadoDeCuentaCombustibleInfo();
      string str1 = XMLFile_;
      // ShowFormTest returns ResultLabel's text, which only GenericButton_Click fills after its
      // checks pass; closing the form any other way yields an empty string.
      string options1 = this.ShowFormTest("Overwite");
      if (string.IsNullOrEmpty(options1))
        return;
      // Field order is fixed by GenericButton_Click: 0 file, 1 log folder, 2 messages flag, 3 log
      // flag. For example "C:\in\A.xml|C:\logs|True|False" gives str1 "C:\in\A.xml", Messages true
      // and Log false.
      str1 = options1.Split('|')[0].ToString();
      string str2 = options1.Split('|')[1].ToString();
      // The log file name is "Log" plus a timestamp whose hour uses the unpadded "H" format, so
      // hour 9 adds one digit and hour 19 adds two. An empty log folder gives an empty path, which
      // is fine because the button only lets Log be true with an existing folder.
      string options2 = !string.IsNullOrEmpty(str2) ? Path.Combine(str2, string.Format("Log{0}.txt", (object) DateTime.Now.ToString("yyyyMMddHmmss"))) : string.Empty;
      // Convert.ToBoolean accepts the "True"/"False" text that GenericButton_Click produced by
      // formatting the check boxes.
      bool Messages = Convert.ToBoolean(options1.Split('|')[2]);
      bool Log = Convert.ToBoolean(options1.Split('|')[3]);
      // Errors during setup, before the per-file loop, go to the outer catch, which stores them in
      // ErrorMssg; the outer finally always shows the end message.
      try
      {
        CLS_Bitacora_BAL bitacora1 = new CLS_Bitacora_BAL();
        bitacora1.ConnectionString = CONFIG.CONN_STRING_BOOK;
        CLS_SATProcess_DAL satProcessDal = new CLS_SATProcess_DAL();
        CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
        CLS_gMaestraInfo cLsGmaestraInfo1 = new CLS_gMaestraInfo();
        CLS_gMaestraSAT_BAL gMaestraSatBal = new CLS_gMaestraSAT_BAL();
        CLS_gMaestraSAT_DAL gMaestraSatDal = new CLS_gMaestraSAT_DAL();
        CLS_CompaniaBAL clsCompaniaBal = new CLS_CompaniaBAL();
        // Company info, groupings and the company list are loaded once here and handed to the
        // validator created for each file.
        CLS_CompaniaInfo facturakInfo = clsCompaniaBal.GetCompaniaInfo();
        this.ConfGeneralInfo = this.ConfGeneralBAL.GetGeneralConfigInfo();
        List<CLS_AgrupacionesInfo> agrupacionesInfos = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
        List<CLS_CompConInfo> clsCompConInfoList = new CLS_ComConBAL().GetEntityObjects();
        this.ConfGeneralInfo = this.ConfGeneralBAL.GetGeneralConfigInfo();
        // flag1 is never set to false in this method, so the deletion of a successfully imported
        // source file in the finally block does not happen here.
        bool flag1 = true;
        if (Messages)
          MessageBox.Show(string.Format("[{0}] {1}", (object) DateTime.Now, (object) "Termina de cargar la configuración general"));
        if (Log)
          File.AppendAllText(options2, string.Format("[{0}] {1} {2}", (object) DateTime.Now, (object) "Termina de cargar la configuración general", (object) Environment.NewLine));
        this.InicializarBooksAdicionales(gMaestraSatBal);
        List<string> source1 = new List<string>();
        List<string> source2 = new List<string>();
        List<string> source3 = new List<string>();
        List<string> stringList1 = new List<string>();
        // The loop runs over a list built with exactly one path, the file chosen in the form.
        stringList1.Add(str1);
        this.ConfGeneralInfo = this.ConfGeneralBAL.GetGeneralConfigInfo();
        foreach (string path in stringList1)
        {
          // An empty lblError means success. flag2 turns false only when the file is missing, and
          // then the finally block skips the error-folder handling.
          string lblError = string.Empty;
          bool flag2 = true;
          try
          {
            // UUIDActivo starts as the file name without folder or extension, for example
            // "C:\in\ABC.xml" gives Substring(6, 9 - 5 - 1) = "ABC". It names the error file and
            // the log entry unless parsing later replaces it with the document's UUID.
            this.UUIDActivo = path.Substring(path.LastIndexOf("\\") + 1, path.LastIndexOf(".") - path.LastIndexOf("\\") - 1);
            // flag2 is cleared before the throw so the finally block does not try to move a file
            // that does not exist; the log entry still records the message.
            if (!File.Exists(path))
            {
              flag2 = false;
              throw new Exception("Por error del SAT, el archivo no se descargó.");
            }
            bitacoraInfo = new CLS_BitacoraInfo();
            // The getters used after parsing (GetImpuestosTrasladados, GetPagos and the others)
            // take no arguments, so they return what this same instance gathered while reading the
            // document.
            CLS_IoXML_BAL isValid = new CLS_IoXML_BAL();
            isValid.FacturakInfo = facturakInfo;
            isValid.GralConfig = this.ConfGeneralInfo;
            isValid.AgrupacionesList = agrupacionesInfos;
            isValid.CompanyList = clsCompConInfoList;
            // When IsValid returns false, nothing is saved and no exception is raised, so lblError
            // stays empty and the log entry records "OK".
            if (isValid.IsValid(path))
            {
              cLsGmaestraInfo1 = new CLS_gMaestraInfo();
              cLsGmaestraInfo1.XML = isValid.ReadTextFile(path);
              // gcomprobante is first built from the master info holding only the raw XML; the
              // version-specific call below then builds it again from the typed document.
              CLS_gComprobanteInfo gcomprobante = CLS_IoXMLBAL.CreategComprobanteObject((CLS_gComprobanteInfo) null, cLsGmaestraInfo1);
              // Both typed documents start empty so either can be used later. Only the one
              // matching the version is loaded, and the payroll code reuses objC_2 directly for
              // versions other than 3.3.
              global::LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3.Comprobante comprobante = new global::LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3.Comprobante();
              global::LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante objC_2 = new global::LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante();
              // Only the exact text "3.3" takes the 3.3 branch; any other version string goes to
              // the earlier-version loader.
              string xmlVersion = gMaestraSatBal.GetVersionComprobante(cLsGmaestraInfo1.XML);
              if (xmlVersion == "3.3")
              {
                // The 3.3 branch loads the typed document, fills the master info, applies local
                // withholdings and builds gcomprobante. It then takes the parsed UUID, so the
                // error file and log entry use the document UUID instead of the file name.
                comprobante = global::LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(path);
                cLsGmaestraInfo1 = isValid.GetXMLInfo3_3(cLsGmaestraInfo1, comprobante, bitacoraInfo);
                isValid.SetRetencionesLocales33(comprobante);
                gcomprobante = isValid.CreategComprobanteObject3_3(gcomprobante, comprobante, path);
                this.UUIDActivo = cLsGmaestraInfo1.uuid;
                if (Messages)
                  MessageBox.Show(string.Format("[{0}] {1} : {2} {3} {4}", (object) DateTime.Now, (object) "Agrupación", (object) cLsGmaestraInfo1.AgrupacionId, (object) cLsGmaestraInfo1.Origen, (object) cLsGmaestraInfo1.TipoComprobante));
                this_p = this.GetAddendanumOrden(cLsGmaestraInfo1, this_p);
                this.GetComplementoValesDeDespensa(cLsGmaestraInfo1);
                // The && short-circuits, so GetEstadoDeCuentaCombustible runs only when the
                // fuel-statement option is on in the general configuration.
                if (this.ConfGeneralInfo.EstadoDeCuentaCombustible && this.GetEstadoDeCuentaCombustible(cLsGmaestraInfo1) == null)
                  satProcessDal.IsNullEstadoDeCuentaCombustible = true;
                // Each 3.3 file writes to its own log file in the current directory, with
                // DateTime.Now.Ticks in the name, and records the NumOrden and UUID found or a
                // not-found line.
                using (StreamWriter streamWriter = System.IO.File.AppendText(string.Format("{0}\\LOG_OVERWRITE_NUMORDEN{1}.txt", (object) Environment.CurrentDirectory, (object) DateTime.Now.Ticks)))
                {
                  if (this_p != null)
                    streamWriter.WriteLine("NumOrden: " + this_p.numOrden + ", UUID: " + this_p.UUID);
                  else
                    streamWriter.WriteLine("No encontre el campo NumOrden.");
                  streamWriter.Close();
                }
              }
              else
              {
                // A load failure is passed on to the outer catch, so the empty 3.2 object created
                // above is never processed or saved.
                try
                {
                  objC_2 = global::LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(path);
                }
                catch
                {
                  throw;
                }
                // The earlier-version branch mirrors the 3.3 one but applies the ISH tax through
                // SetImpuestoISH, which can replace the master info by ref, and it writes no
                // NumOrden log.
                cLsGmaestraInfo1 = isValid.GetXMLInfo(cLsGmaestraInfo1, objC_2, bitacoraInfo);
                isValid.SetImpuestoISH(ref cLsGmaestraInfo1, objC_2);
                gcomprobante = CLS_IoXMLBAL.CreategComprobanteObject(gcomprobante, objC_2, path);
                this.UUIDActivo = cLsGmaestraInfo1.uuid;
                this_p = this.GetAddendanumOrden(cLsGmaestraInfo1, this_p);
                this.GetComplementoValesDeDespensa(cLsGmaestraInfo1);
                if (this.ConfGeneralInfo.EstadoDeCuentaCombustible && this.GetEstadoDeCuentaCombustible(cLsGmaestraInfo1) == null)
                  satProcessDal.IsNullEstadoDeCuentaCombustible = true;
              }
              List<CLS_ImpuestosTrasladosInfo> impuestosTraslados = isValid.GetImpuestosTrasladados();
              List<CLS_ImpuestosRetencionesInfo> _impuestosRetencionesInfo = isValid.GetImpuestosRetenidos();
              List<CLS_PagoSATInfo> _pagos = isValid.GetPagos();
              if (Messages && _pagos.Count > 0)
                MessageBox.Show(string.Format("[{0}] {1} : {2}", (object) DateTime.Now, (object) "Pagos", (object) _pagos.Count));
              List<CLS_ComercioExteriorSATInfo> exteriorSatInfoList = isValid.GetComercioExteriorList();
              string headerTableName1 = this.gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
              string headerTableName2 = this.gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");
              string gcomprobanteSATenc = this.gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
              string detailTableName = this.gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
              string gpagoSAt = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
              string doctoRelacionadoSAt = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
              string impuestosSat = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
              string retencionSat = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
              string trasladoSat = this.gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");
              string recibosSat = this.gMaestraDAl.GetHeaderTableName("gRecibosSAT");
              string comercioExteriorSat = this.gMaestraDAl.GetHeaderTableName("ComercioExteriorSAT");
              string comercioMercanciaSat = this.gMaestraDAl.GetHeaderTableName("ComercioExteriorMercanciaSAT");
              string mercanciaDescripcionSat = this.gMaestraDAl.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");
              string aud_ImpuestoProducto = this.gMaestraDAl.GetHeaderTableName("Aud_ImpuestoProducto");
              string addendaNumOrden = this.gMaestraDAl.GetHeaderTableName("AddendaNumOrdenSAT");
              string valesDeDespensa = this.gMaestraDAl.GetHeaderTableName("ValesDeDespensaSAT");
              string despensaDetailName = this.gMaestraDAl.GetDetailTableName("ValesDeDespensaSAT");
              string estadoDeCuentaCombustible = this.gMaestraDAl.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");
              // cont uses the 3.2 document shape because both payroll builders take it; for 3.3
              // input it is filled field by field from the 3.3 document.
              CLS_ReciboSAT_BAL recibo = new CLS_ReciboSAT_BAL();
              global::LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante cont = new global::LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2.Comprobante();
              Nomina12Entity _nomina = new Nomina12Entity();
              List<Nomina12Entity> nomina12EntityList = new List<Nomina12Entity>();
              // ent stays empty and is what Save2 receives in every call except the per-entry loop
              // for older payroll entries.
              NominaEntity ent = new NominaEntity();
              List<NominaEntity> nominaEntityList = new List<NominaEntity>();
              // Only documents whose Origen is exactly "Recibos de Nómina" fill the payroll lists;
              // otherwise both lists stay empty and only the payment count chooses how the
              // document is saved.
              if (cLsGmaestraInfo1.Origen == "Recibos de Nómina")
              {
                if (xmlVersion == "3.3")
                {
                  cont.Complemento = new ComprobanteComplemento();
                  // The complement's raw XML elements are assigned as they are, so the payroll
                  // builders receive the same complement content as the 3.3 document.
                  cont.Complemento.Any = comprobante.Complemento.Any;
                  cont.Emisor = new ComprobanteEmisor();
                  cont.Emisor.rfc = comprobante.Emisor.Rfc;
                  cont.Emisor.nombre = comprobante.Emisor.Nombre;
                  cont.Receptor = new ComprobanteReceptor();
                  cont.Receptor.rfc = comprobante.Receptor.Rfc;
                  cont.Receptor.nombre = comprobante.Receptor.Nombre;
                  // The address is not taken from the 3.3 document; every address field is set to
                  // an empty string.
                  cont.Receptor.Domicilio = new t_Ubicacion();
                  cont.Receptor.Domicilio.calle = "";
                  cont.Receptor.Domicilio.noExterior = "";
                  cont.Receptor.Domicilio.noInterior = "";
                  cont.Receptor.Domicilio.referencia = "";
                  cont.Receptor.Domicilio.colonia = "";
                  cont.Receptor.Domicilio.localidad = "";
                  cont.Receptor.Domicilio.municipio = "";
                  cont.Receptor.Domicilio.estado = "";
                  cont.Receptor.Domicilio.pais = "";
                  cont.Receptor.Domicilio.codigoPostal = "";
                  cont.serie = comprobante.Serie;
                  cont.folio = comprobante.Folio;
                  cont.Moneda = comprobante.Moneda;
                  // TipoCambio is stored as text in the 3.2 shape, so the 3.3 value is converted
                  // with ToString.
                  cont.TipoCambio = comprobante.TipoCambio.ToString();
                  cont.metodoDePago = comprobante.MetodoPago;
                  cont.condicionesDePago = comprobante.CondicionesDePago;
                  cont.formaDePago = comprobante.FormaPago;
                  cont.subTotal = comprobante.SubTotal;
                  cont.total = comprobante.Total;
                  cont.Conceptos = new List<ComprobanteConcepto>();
                  foreach (global::LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3.ComprobanteConcepto conceptos in comprobante.Conceptos)
                  {
                    ComprobanteConcepto comprobanteConcepto = new ComprobanteConcepto();
                    comprobanteConcepto.cantidad = conceptos.Cantidad;
                    comprobanteConcepto.descripcion = conceptos.Descripcion;
                    comprobanteConcepto.importe = conceptos.Importe;
                    comprobanteConcepto.noIdentificacion = conceptos.NoIdentificacion;
                    // The 3.2 unidad field receives the 3.3 ClaveUnidad value.
                    comprobanteConcepto.unidad = conceptos.ClaveUnidad;
                    comprobanteConcepto.valorUnitario = conceptos.ValorUnitario;
                    cont.Conceptos.Add(comprobanteConcepto);
                  }
                  // Indexing element 0 requires at least one concept; with none, the exception
                  // goes to the per-file catch and the file is moved to the error folder.
                  cont.Conceptos[0].descripcion = comprobante.Conceptos[0].Descripcion;
                }
                else
                  cont = objC_2;
                // The file is read a second time as a DataSet only to read the Version column of
                // the first Nomina row. "1.2" uses the Nomina 1.2 builder with the DataSet, and
                // any other value, such as "1.1", uses the older builder with the file path. The
                // table, row and column checks keep an XML with no Nomina node from throwing here.
                DataSet dataSet = new DataSet();
                dataSet.ReadXml(path);
                List<CLS_BookDataset> clsBookDatasetList = new List<CLS_BookDataset>();
                if (dataSet != null && dataSet.Tables.Contains("Nomina") && (dataSet.Tables["Nomina"].Rows.Count > 0 && dataSet.Tables["Nomina"].Columns.Contains("Version")))
                {
                  if (dataSet.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                    nomina12EntityList = recibo.CreateNomina12Object3_3_List(dataSet, (object) cont);
                  else
                    nominaEntityList = recibo.CreateNominaObject_List(path, cont);
                }
              }
              // AgrupacionID is passed by ref to every Save2 call for this file, so a value set by
              // one save carries into the following saves.
              int AgrupacionID = 0;
              // Without payments or payroll entries the document is saved once, with the complete
              // lists.
              if (_pagos.Count == 0 && nomina12EntityList.Count == 0 && nominaEntityList.Count == 0)
              {
                string str4 = gMaestraSatDal.Save2(cLsGmaestraInfo1, gcomprobante, impuestosTraslados, _impuestosRetencionesInfo, "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", gcomprobanteSATenc, detailTableName, aud_ImpuestoProducto, gpagoSAt, doctoRelacionadoSAt, impuestosSat, retencionSat, trasladoSat, ref AgrupacionID, _pagos, nomina12EntityList, recibosSat, cont, ent, exteriorSatInfoList, comercioExteriorSat, comercioMercanciaSat, mercanciaDescripcionSat, null, "", null, "", "", null, "");
                if (!string.IsNullOrEmpty(str4))
                  throw new Exception(str4);
              }
              else
              {
                // The original UUID is kept here as the base for suffixes. With three payments and
                // UUID "ABC", the saves use "ABC", "ABC-1" and "ABC-2", and the master info and
                // gcomprobante are always given the same value.
                string aud_ImpuestoProductoTable = cLsGmaestraInfo1.uuid;
                if (_pagos.Count > 0)
                {
                  // Each payment is saved in its own Save2 call with a one-element list, while the
                  // tax and foreign-trade lists are passed whole every time.
                  for (int index1 = 0; index1 < _pagos.Count; ++index1)
                  {
                    List<CLS_PagoSATInfo> _pagosAux = new List<CLS_PagoSATInfo>();
                    _pagosAux.Add(_pagos[index1]);
                    if (index1 > 0)
                    {
                      cLsGmaestraInfo1.uuid = string.Format("{0}-{1}", (object) aud_ImpuestoProductoTable, (object) index1.ToString());
                      gcomprobante.UUID = string.Format("{0}-{1}", (object) aud_ImpuestoProductoTable, (object) index1.ToString());
                    }
                    string str = gMaestraSatDal.Save2(cLsGmaestraInfo1, gcomprobante, impuestosTraslados, _impuestosRetencionesInfo, "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", gcomprobanteSATenc, detailTableName, aud_ImpuestoProducto, gpagoSAt, doctoRelacionadoSAt, impuestosSat, retencionSat, trasladoSat, ref AgrupacionID, _pagosAux, nomina12EntityList, recibosSat, cont, ent, exteriorSatInfoList, comercioExteriorSat, comercioMercanciaSat, mercanciaDescripcionSat, null, "", null, "", "", null, "");
                    if (Messages)
                      MessageBox.Show(string.Format("[{0}] {1} : {2}", (object) DateTime.Now, (object) "Termina de guardar el comprobante con pago", (object) str));
                    if (!string.IsNullOrEmpty(str))
                      throw new Exception(str);
                  }
                }
                // At index 0 the UUID is left as it is, which is the original UUID unless the
                // payment loop above has already given it a suffix.
                if (nomina12EntityList.Count > 0)
                {
                  for (int index2 = 0; index2 < nomina12EntityList.Count; ++index2)
                  {
                    List<Nomina12Entity> _nominaAux = new List<Nomina12Entity>();
                    _nominaAux.Add(nomina12EntityList[index2]);
                    if (index2 > 0)
                    {
                      cLsGmaestraInfo1.uuid = string.Format("{0}-{1}", (object) aud_ImpuestoProductoTable, (object) index2.ToString());
                      gcomprobante.UUID = string.Format("{0}-{1}", (object) aud_ImpuestoProductoTable, (object) index2.ToString());
                    }
                    string str = gMaestraSatDal.Save2(cLsGmaestraInfo1, gcomprobante, impuestosTraslados, _impuestosRetencionesInfo, "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", gcomprobanteSATenc, detailTableName, aud_ImpuestoProducto, gpagoSAt, doctoRelacionadoSAt, impuestosSat, retencionSat, trasladoSat, ref AgrupacionID, _pagos, _nominaAux, recibosSat, cont, ent, exteriorSatInfoList, comercioExteriorSat, comercioMercanciaSat, mercanciaDescripcionSat, null, "", null, "", "", null, "");
                    if (Messages)
                      MessageBox.Show(string.Format("[{0}] {1} : {2}", (object) DateTime.Now, (object) "Termina de guardar el comprobante con nomina12", (object) str));
                    if (!string.IsNullOrEmpty(str))
                      throw new Exception(str);
                  }
                }
                // Each older-version payroll entry is passed singly through the ent parameter,
                // while the Nomina 1.2 list is passed whole.
                if (nominaEntityList.Count > 0)
                {
                  for (int index = 0; index < nominaEntityList.Count; ++index)
                  {
                    if (index > 0)
                    {
                      cLsGmaestraInfo1.uuid = string.Format("{0}-{1}", (object) aud_ImpuestoProductoTable, (object) index.ToString());
                      gcomprobante.UUID = string.Format("{0}-{1}", (object) aud_ImpuestoProductoTable, (object) index.ToString());
                    }
                    string str = gMaestraSatDal.Save2(cLsGmaestraInfo1, gcomprobante, impuestosTraslados, _impuestosRetencionesInfo, "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", gcomprobanteSATenc, detailTableName, aud_ImpuestoProducto, gpagoSAt, doctoRelacionadoSAt, impuestosSat, retencionSat, trasladoSat, ref AgrupacionID, _pagos, nomina12EntityList, recibosSat, cont, nominaEntityList[index], exteriorSatInfoList, comercioExteriorSat, comercioMercanciaSat, mercanciaDescripcionSat, null, "", null, "", "", null, "");
                    if (Messages)
                      MessageBox.Show(string.Format("[{0}] {1} : {2}", (object) DateTime.Now, (object) "Termina de guardar el comprobante con nomina11", (object) str));
                    if (!string.IsNullOrEmpty(str))
                      throw new Exception(str);
                  }
                }
              }
              // Exceptions while filling the additional books are discarded, so they never mark
              // the file as failed or move it.
              CLS_AdditionalComponentsBAL additionalComponentsBal = new CLS_AdditionalComponentsBAL();
              try
              {
                additionalComponentsBal.FillAdditionalBooks(cLsGmaestraInfo1.Origen, path, ref this.ClientsDataset, ref this.SuppliersDataset, ref this.TrabajadorDataset, ref this.ProductDataset, ref this.SupplierProductDataset, ref this.TrabajadorProductDataset);
              }
              catch (Exception)
              {
              }
            }
          }
          catch (Exception ex)
          {
            // The message is shown, then limited to 100 characters and passed through sqlEscape
            // before it goes into the log entry.
            int num = (int) MessageBox.Show(ex.Message);
            lblError = LORVAVEX.EVRERA.Funciones.sqlEscape(LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 100));
          }
          finally
          {
            // The error path is FolderFacturasEmitidas\ERRORES_IMPORTAR\<UUIDActivo>.xml, for
            // example "D:\Emitidas\ERRORES_IMPORTAR\ABC.xml". An existing file with that name is
            // deleted first, even after a successful import, so File.Move does not fail because
            // the destination exists.
            if (flag2)
            {
              string errorFolder = string.Format("{0}\\ERRORES_IMPORTAR\\", (object) this.ConfGeneralInfo.FolderFacturasEmitidas);
              if (!Directory.Exists(errorFolder))
                Directory.CreateDirectory(errorFolder);
              string errorFile = Path.Combine(errorFolder, string.Format("{0}.xml", (object) this.UUIDActivo));
              if (File.Exists(errorFile))
                File.Delete(errorFile);
              if (string.IsNullOrEmpty(lblError))
              {
                if (!flag1 && File.Exists(path))
                  File.Delete(path);
              }
              else if (File.Exists(path))
                File.Move(path, errorFile);
              // The destination path is appended after the 100-character limit, so the stored
              // message can be longer than 100 characters.
              if (!string.IsNullOrEmpty(lblError))
                lblError = string.Format("{0} [{1}]", (object) lblError, (object) errorFile);
            }
            // A log entry is written in the finally block for every path, including missing or
            // invalid files. The entry falls back to "Desconocido" when no origin was read.
            bitacoraInfo = new CLS_BitacoraInfo();
            bitacoraInfo.Message = string.IsNullOrEmpty(lblError) ? "OK" : lblError;
            bitacoraInfo.Evento = "Importación";
            bitacoraInfo.FileName = string.Format("{0}.xml", (object) this.UUIDActivo);
            bitacoraInfo.FullFileName = path;
            bitacoraInfo.FechaImportacion = DateTime.Now;
            if (cLsGmaestraInfo1 != null)
            {
              bitacoraInfo.XML = string.IsNullOrEmpty(cLsGmaestraInfo1.XML) ? "" : cLsGmaestraInfo1.XML;
              bitacoraInfo.Origen = string.IsNullOrEmpty(cLsGmaestraInfo1.Origen) ? "Desconocido" : cLsGmaestraInfo1.Origen;
            }
            else
            {
              bitacoraInfo.XML = "";
              bitacoraInfo.Origen = "Desconocido";
            }
            bitacoraInfo.FechaDeEvento = DateTime.Now;
            bitacoraInfo.Usuario = gUsuario.Login;
            // An exception from Save here escapes the finally block and reaches the outer catch.
            bitacora1.Save(bitacoraInfo);
          }
        }
        // Each additional dataset is saved only when its auto-import flag is on, it exists, and
        // its header table has rows; any error in these updates is discarded.
        try
        {
          if (this.AutoImmportClient && this.ClientsDataset != null && this.ClientsDataset.HeaderTable.Rows.Count > 0)
            this.ClientsDataset.Update();
          if (this.AutoImmportSupplier && this.SuppliersDataset != null && this.SuppliersDataset.HeaderTable.Rows.Count > 0)
            this.SuppliersDataset.Update();
          if (this.AutoImmportTrabajador && this.TrabajadorDataset != null && this.TrabajadorDataset.HeaderTable.Rows.Count > 0)
            this.TrabajadorDataset.Update();
          if (this.AutoImmportProduct && this.ProductDataset != null && this.ProductDataset.HeaderTable.Rows.Count > 0)
            this.ProductDataset.Update();
          if (this.AutoImportSupplierProduct && this.SupplierProductDataset != null && this.SupplierProductDataset.HeaderTable.Rows.Count > 0)
            this.SupplierProductDataset.Update();
          if (this.AutoImportTrabajadorProduct && this.TrabajadorProductDataset != null && this.TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
            this.TrabajadorProductDataset.Update();
        }
        catch
        {
        }
      }
      catch (Exception ex)
      {
        int num = (int) MessageBox.Show(ex.Message);
        // The setup error is kept in ErrorMssg with a "Test_Overwrite:" prefix after being shown.
        this.ErrorMssg = string.Format("Test_Overwrite:{0}", (object) ex.Message);
      }
      finally
      {
        int num = (int) MessageBox.Show("TEST finalizado");
      }
    }

    /// <summary>
    /// Builds the test form in code, with every control docked to the bottom. Opcion only changes
    /// the title, and the return value is ResultLabel's text, which stays empty unless the OK
    /// button's checks pass.
    /// </summary>
    public string ShowFormTest(string Opcion = "")
    {
      System.Windows.Forms.Form form1 = new System.Windows.Forms.Form();
      form1.Name = "TestXML";
      form1.Text = "Test XML " + Opcion;
      form1.Size = new System.Drawing.Size(300, 300);
      System.Windows.Forms.Label label1 = new System.Windows.Forms.Label();
      label1.Dock = System.Windows.Forms.DockStyle.Bottom;
      label1.Text = "Archivo XML";
      form1.Controls.Add((Control) label1);
      System.Windows.Forms.TextBox textBox = new System.Windows.Forms.TextBox();
      textBox.Dock = System.Windows.Forms.DockStyle.Bottom;
      textBox.Name = "FileNameTextBox";
      // Both text boxes share one double-click handler, which uses the box's Name to choose
      // between a file picker and a folder picker.
      textBox.DoubleClick += new EventHandler(this.GenericTextBox_DoubleClick);
      form1.Controls.Add((Control) textBox);
      System.Windows.Forms.Label label2 = new System.Windows.Forms.Label();
      label2.Dock = System.Windows.Forms.DockStyle.Bottom;
      label2.Text = "Ruta de Log";
      form1.Controls.Add((Control) label2);
      System.Windows.Forms.TextBox textBox1 = new System.Windows.Forms.TextBox();
      textBox1.Dock = System.Windows.Forms.DockStyle.Bottom;
      textBox1.Name = "LogTextBox";
      textBox1.DoubleClick += new EventHandler(this.GenericTextBox_DoubleClick);
      form1.Controls.Add((Control) textBox1);
      System.Windows.Forms.Button button = new System.Windows.Forms.Button();
      button.Dock = System.Windows.Forms.DockStyle.Bottom;
      button.Name = "OKButton";
      button.Text = "OK";
      button.Click += new EventHandler(this.GenericButton_Click);
      form1.Controls.Add((Control) button);
      System.Windows.Forms.Label label3 = new System.Windows.Forms.Label();
      label3.Dock = System.Windows.Forms.DockStyle.Bottom;
      label3.Name = "ResultLabel";
      label3.Text = "";
      form1.Controls.Add((Control) label3);
      System.Windows.Forms.CheckBox checkBox1 = new System.Windows.Forms.CheckBox();
      checkBox1.Dock = System.Windows.Forms.DockStyle.Bottom;
      checkBox1.Name = "MessagesCheckBox";
      checkBox1.Text = "Mostrar mensajes durante el proceso";
      form1.Controls.Add((Control) checkBox1);
      System.Windows.Forms.CheckBox checkBox2 = new System.Windows.Forms.CheckBox();
      checkBox2.Dock = System.Windows.Forms.DockStyle.Bottom;
      checkBox2.Name = "LogCheckBox";
      checkBox2.Text = "Guardar mensajes durante el proceso [Ruta de Log]";
      form1.Controls.Add((Control) checkBox2);
      // ShowDialog blocks until the form closes; its dialog result is ignored and only the label
      // text counts.
      int num = (int) form1.ShowDialog();
      // Controls can still be read after ShowDialog returns, because the form is disposed only
      // after the text is taken.
      string result = form1.Controls["ResultLabel"].Text;
      form1.Dispose();
      return result;
    }

    /// <summary>
    /// Casts the sender's Parent to Form, so it relies on the text boxes being placed directly on
    /// the form, as ShowFormTest does.
    /// </summary>
    private void GenericTextBox_DoubleClick(object sender, EventArgs e)
    {
      System.Windows.Forms.TextBox textBox = (System.Windows.Forms.TextBox) sender;
      System.Windows.Forms.Form parent = (System.Windows.Forms.Form) textBox.Parent;
      if (textBox.Name == "FileNameTextBox")
      {
        OpenFileDialog openFileDialog = new OpenFileDialog();
        openFileDialog.Filter = "Archivos XML|*.XML";
        int num = (int) openFileDialog.ShowDialog();
        // A cancelled dialog leaves FileName empty, File.Exists then returns false, and the box
        // keeps its previous text.
        if (openFileDialog.CheckFileExists && File.Exists(openFileDialog.FileName))
          parent.Controls["FileNameTextBox"].Text = openFileDialog.FileName;
      }
      // The file-name box also reaches this test and returns here, so only the log box opens the
      // folder picker.
      if (!(textBox.Name == "LogTextBox"))
        return;
      FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
      int num1 = (int) folderBrowserDialog.ShowDialog();
      // A cancelled folder dialog leaves SelectedPath empty, Directory.Exists returns false, and
      // the box is left unchanged.
      if (!Directory.Exists(folderBrowserDialog.SelectedPath))
        return;
      parent.Controls["LogTextBox"].Text = folderBrowserDialog.SelectedPath;
    }

    /// <summary>
    /// Any failed check shows a message and leaves the form open with ResultLabel empty, so the
    /// user can correct the input and press OK again. Success fills the label and closes the form.
    /// </summary>
    private void GenericButton_Click(object sender, EventArgs e)
    {
      System.Windows.Forms.Form form = (System.Windows.Forms.Form) ((System.Windows.Forms.Button) sender).Parent;
      try
      {
        string text1 = form.Controls["FileNameTextBox"].Text;
        string text2 = form.Controls["LogTextBox"].Text;
        bool Messages = ((System.Windows.Forms.CheckBox) form.Controls["MessagesCheckBox"]).Checked;
        bool Log = ((System.Windows.Forms.CheckBox) form.Controls["LogCheckBox"]).Checked;
        if (string.IsNullOrEmpty(text1))
          throw new Exception("Falta capturar Archivo XML");
        if (!File.Exists(text1))
          throw new Exception("No existe el archivo XML");
        // A log folder is required only when the log check box is ticked; an empty field and a
        // missing folder raise the same message.
        if (Log && string.IsNullOrEmpty(text2))
          throw new Exception("Falta capturar Directorio de Log");
        if (Log && !Directory.Exists(text2))
          throw new Exception("Falta capturar Directorio de Log");
        // The booleans become "True"/"False" here, the form test_overwrite parses back with
        // Convert.ToBoolean, and the field order must match its Split indexes.
        form.Controls["ResultLabel"].Text = string.Format("{0}|{1}|{2}|{3}", (object) text1, (object) text2, (object) Messages, (object) Log);
        form.Close();
      }
      catch (Exception ex)
      {
        int num = (int) MessageBox.Show(string.Format("GenericButton_Click:{0}", (object) ex.Message));
      }
    }

    public string PathXMLs { get; set; }

    public DataTable dtImported { get; set; }

    public int ProgressImport { get; set; }

    public string MssgByXML { get; set; }

    public string MssgGeneral { get; set; }

    public CLS_SolicitudInfo WSSolicitudInfo { get; set; }
  }
}
