/*
 * Builds a payroll entity from an imported invoice and appends addenda rows to an import DataSet.
 * CreateNomina12Object takes the payroll header, deductions, disabilities and other payments from
 * tables of the DataSet it is given. It then fills the issuer, receiver and perceptions by
 * re-reading the nomina12 XML elements held in the Comprobante's Complemento. CargarAddenda and
 * CargarValesDeDespensa parse the raw XML text again and add rows whose UUID is copied from the
 * last gMaestra row, so they must run after that table holds the current document's row. The
 * remaining three methods are small helpers: type-code names, Spanish month names and a composite
 * payroll key.
 */
using System;
using System.Xml;
using System.Data;
using CFDLib.Entities;
using LORVAVEX.EVRERA.GLOBAL;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Cryptography;
using CFDlibSerializer.Entities.Cfd32;
using System.Web.UI.WebControls;
using System.Web.UI;
using System.Xml.Serialization;
using System.Runtime.Remoting.Metadata.W3cXsd2001;
using CFDLib.Entities.Complementos.Nomina12;
using CFDlibSerializer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Returns null when the DataSet has no Nomina table or that table is empty; otherwise it
        /// returns a filled entity. Every exception, including the one raised for a missing
        /// Deduccion node, is caught at the end and rethrown as a plain Exception.
        /// </summary>
        private NominaEntity CreateNomina12Object(DataSet Ds, Comprobante Comprobante)
        {
            try
            {
                NominaEntity Nomina = new NominaEntity();

                // Ds is tested for null before any table is read, but Comprobante is not checked
                // until the XML part below.
                if (Ds != null && Ds.Tables.Contains("Nomina") && Ds.Tables["Nomina"].Rows.Count > 0)
                {
                    
                    
                    #region Nomina

                    // oNomina and Nomina point to the same object, so values set through either
                    // name land in the entity that is returned.
                    NominaEntity oNomina = Nomina;

                    // Only row 0 of the Nomina table is read, and any extra rows are ignored. An
                    // absent column leaves the property at its default. A DBNull cell turns into
                    // an empty string, which makes the decimal.Parse and DateTime.Parse calls
                    // below throw.
                    if (Ds.Tables["Nomina"].Columns.Contains("Version"))  oNomina.Version = Ds.Tables["Nomina"].Rows[0]["Version"].ToString();

                    if (Ds.Tables["Nomina"].Columns.Contains("TipoNomina"))
                        oNomina.TipoNomina = Ds.Tables["Nomina"].Rows[0]["TipoNomina"].ToString();

                    // decimal.Parse uses the current thread culture, so the separator in the text
                    // must match that culture, for example "1234.50" under a culture that uses a
                    // dot.
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalPercepciones"))
                        oNomina.TotalPercepciones = decimal.Parse(Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"].ToString());

                    if (Ds.Tables["Nomina"].Columns.Contains("TotalDeducciones"))
                        oNomina.TotalDeducciones = decimal.Parse(Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"].ToString());


                    if (Ds.Tables["Nomina"].Columns.Contains("TotalOtrosPagos"))
                        oNomina.TotalOtrosPagos = decimal.Parse(Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"].ToString());

                    if (Ds.Tables["Nomina"].Columns.Contains("NumDiasPagados"))
                        oNomina.NumDiasPagados = decimal.Parse(Ds.Tables["Nomina"].Rows[0]["NumDiasPagados"].ToString());

                    // DateTime.Parse also follows the current culture. An ISO text such as the one
                    // in a CFDI attribute is accepted whatever the culture is.
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaInicialPago"))
                        oNomina.FechaInicialPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaInicialPago"].ToString());
                    

                    if (Ds.Tables["Nomina"].Columns.Contains("FechaFinalPago"))
                        oNomina.FechaFinalPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaFinalPago"].ToString());

                    if (Ds.Tables["Nomina"].Columns.Contains("FechaPago"))
                        oNomina.FechaPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaPago"].ToString());


                    #region /*Deducciones de la Nomina*/

                    // The deduction totals come from row 0 only. A Deducciones table with no rows
                    // leaves oNomina.Deducciones null instead of empty.
                    if (Ds.Tables.Contains("Deducciones") && Ds.Tables["Deducciones"].Rows.Count>0)
                    {
                        oNomina.Deducciones = new DeduccionesEntity();

                        #region Atributos de deducciones

                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalImpuestosRetenidos"))
                            oNomina.Deducciones.TotalImpuestosRetenidos = decimal.Parse(Ds.Tables["Deducciones"].Rows[0]["TotalImpuestosRetenidos"].ToString());
                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalOtrasDeducciones"))
                            oNomina.Deducciones.TotalOtrasDeducciones = decimal.Parse(Ds.Tables["Deducciones"].Rows[0]["TotalOtrasDeducciones"].ToString());

                        #endregion


                        // When the Deducciones table has rows but Deduccion is absent or empty,
                        // the else branch throws. That makes the whole method fail, and the outer
                        // catch rethrows the error.
                        if (Ds.Tables.Contains("Deduccion") && Ds.Tables["Deduccion"].Rows.Count>0)
                        {
                            oNomina.Deducciones.Deducciones = new List<DeduccionEntity>();

                            // Every row of the Deduccion table goes into one list. The rows are
                            // not grouped by parent, so the Deduccion table is expected to belong
                            // to this one payroll.
                            foreach (DataRow dr in Ds.Tables["Deduccion"].Rows)
                            {
                                DeduccionEntity Deduccion = new DeduccionEntity();

                                if (Ds.Tables["Deduccion"].Columns.Contains("Clave"))
                                    Deduccion.Clave = dr["Clave"].ToString();

                                if (Ds.Tables["Deduccion"].Columns.Contains("Concepto"))
                                    Deduccion.Concepto = dr["Concepto"].ToString();

                                if (Ds.Tables["Deduccion"].Columns.Contains("Importe"))
                                    Deduccion.Importe = decimal.Parse(dr["Importe"].ToString());

                                if (Ds.Tables["Deduccion"].Columns.Contains("TipoDeduccion"))
                                    Deduccion.TipoDeduccion = dr["TipoDeduccion"].ToString();

                                oNomina.Deducciones.Deducciones.Add(Deduccion);
                            
                            }
                        }


                        else throw new Exception("Este archivo no tiene nodo deduccion.");
                    }

                    #endregion

                    #region /*Incapacidades de la nomina*/
                    // Both tables must exist, but only Incapacidad rows are read, and the
                    // Incapacidades table's own columns are never used.
                    if (Ds.Tables.Contains("Incapacidades") && Ds.Tables.Contains("Incapacidad") && Ds.Tables["Incapacidad"].Rows.Count>0)
                    {
                        oNomina.Incapacidades = new List<IncapacidadEntity>();

                        foreach (DataRow Registro in Ds.Tables["Incapacidad"].Rows)
                        {
                            IncapacidadEntity Incapacidad = new IncapacidadEntity();

                            if (Ds.Tables["Incapacidad"].Columns.Contains("ImporteMonetario"))
                                Incapacidad.ImporteMonetario = decimal.Parse(Registro["ImporteMonetario"].ToString());

                            if (Ds.Tables["Incapacidad"].Columns.Contains("DiasIncapacidad"))
                                Incapacidad.DiasIncapacidad = (int)decimal.Parse(Registro["DiasIncapacidad"].ToString().Trim());

                            if (Ds.Tables["Incapacidad"].Columns.Contains("TipoIncapacidad"))
                                Incapacidad.TipoIncapacidad = Registro["TipoIncapacidad"].ToString();

                            oNomina.Incapacidades.Add(Incapacidad);
                        }
                    }
                    #endregion


                    // As with disabilities, the OtrosPagos wrapper table only has to exist. Each
                    // OtroPago row becomes one entry, in table order.
                    if (Ds.Tables.Contains("OtrosPagos") && Ds.Tables.Contains("OtroPago") && Ds.Tables["OtroPago"].Rows.Count>0)
                    {
                        oNomina.OtrosPagos = new List<OtroPagoEntity>();

                        foreach (DataRow dr in Ds.Tables["OtroPago"].Rows)
                        {
                            OtroPagoEntity OtrosPago = new OtroPagoEntity();

                            if (Ds.Tables["OtroPago"].Columns.Contains("TipoOtroPago"))
                                OtrosPago.TipoOtroPago = dr["TipoOtroPago"].ToString();

                            if (Ds.Tables["OtroPago"].Columns.Contains("Clave"))
                                OtrosPago.Clave = dr["Clave"].ToString();

                            if (Ds.Tables["OtroPago"].Columns.Contains("Concepto"))
                                OtrosPago.Concepto = dr["Concepto"].ToString();

                            if (Ds.Tables["OtroPago"].Columns.Contains("Importe"))
                                OtrosPago.Importe = decimal.Parse(dr["Importe"].ToString());

                            // Only the SubsidioAlEmpleo rows nested under this other payment are
                            // applied. When the table has no relation to OtroPago, every row is
                            // applied and each row overwrites the previous one.
                            if (Ds.Tables.Contains("SubsidioAlEmpleo"))
                            {
                                foreach (DataRow drSubsidio in GetChildRows(dr, "SubsidioAlEmpleo"))
                                {
                                    SubsidioAlEmpleoEntity Subsidio = new SubsidioAlEmpleoEntity();
                                    if (Ds.Tables["SubsidioAlEmpleo"].Columns.Contains("SubsidioCausado"))
                                        Subsidio.SubsidioCausado = decimal.Parse(drSubsidio["SubsidioCausado"].ToString());

                                    OtrosPago.SubsidioAlEmpleo = Subsidio;
                                }
                            }

                            // This follows the same rule as the subsidy: each other payment
                            // receives only the CompensacionSaldosAFavor rows nested under it.
                            if (Ds.Tables.Contains("CompensacionSaldosAFavor"))
                            {
                                foreach (DataRow drCompensacionSaldosAFavor in GetChildRows(dr, "CompensacionSaldosAFavor"))
                                {
                                    CompensacionSaldosAFavorEntity Compensacion = new CompensacionSaldosAFavorEntity();
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("SaldoAFavor"))
                                        Compensacion.SaldoAFavor = decimal.Parse(drCompensacionSaldosAFavor["SaldoAFavor"].ToString());

                                    // int.Parse accepts only whole-number text, so a value written
                                    // with decimals such as "1.0" throws here, unlike the
                                    // decimal-then-cast path used for DiasIncapacidad.
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("Año"))
                                        Compensacion.Año = int.Parse(drCompensacionSaldosAFavor["Año"].ToString());

                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("RemanenteSalFav"))
                                        Compensacion.RemanenteSalFav = decimal.Parse(drCompensacionSaldosAFavor["RemanenteSalFav"].ToString());

                                    OtrosPago.CompensacionSaldosAFavor = Compensacion;
                                }
                            }

                            // The payment is added only after its nested subsidy and compensation
                            // rows have been applied, so the list holds fully built entries.
                            oNomina.OtrosPagos.Add(OtrosPago);

                        }
                    }
                   
                    #endregion

                    #region Detalle de la Nomina

                    // From here on the data comes from the XML elements in Complemento.Any, not
                    // from Ds. Complemento itself must be non-null. If several nomina12:Nomina
                    // elements are present, each one replaces the Emisor, Receptor and
                    // Percepciones set by the one before it.
                    if (Comprobante.Complemento.Any != null && Comprobante.Complemento.Any.Count > 0 )
                    {
                        foreach (XmlElement node in Comprobante.Complemento.Any)
                        {
                            // The match is on the qualified name, so the element must use exactly
                            // the prefix nomina12. The same element under another prefix is
                            // skipped.
                            if (node.Name == "nomina12:Nomina")
                            {
                                // GetElementsByTagName searches all descendants by qualified name.
                                // Only the first Emisor found is used.
                                if (node.GetElementsByTagName("nomina12:Emisor").Count > 0)
                                {
                                    
                                    Nomina.Emisor = new EmisorEntity();                                   

                                    XmlNode xml = node.GetElementsByTagName("nomina12:Emisor").Item(0);
                                    // The element's outer XML is read as a standalone fragment.
                                    // ReadXml then infers a schema in which the Emisor element
                                    // becomes table 0, and a nested EntidadSNCF child becomes a
                                    // separate table with the same name.
                                    XmlTextReader reader = new XmlTextReader(xml.OuterXml, XmlNodeType.Element, null);

                                    DataSet ds = new DataSet();
                                    ds.ReadXml(reader);
                                    // An Emisor with no inferable table leaves Nomina.Emisor as an
                                    // empty entity instead of null.
                                    if (ds.Tables.Count > 0)
                                    {  
                                        DataTable Emisor = new DataTable();
                                        Emisor = ds.Tables[0];
                                        // Each row overwrites the same Emisor properties, so if
                                        // inference yields several rows, the last row's values
                                        // remain.
                                        foreach (DataRow dr in Emisor.Rows)
                                        {
                                            if (Emisor.Columns.Contains("RfcPatronOrigen"))                                            
                                                Nomina.Emisor.RfcPatronOrigen = dr["RfcPatronOrigen"].ToString();

                                            if (Emisor.Columns.Contains("Curp"))
                                                Nomina.Emisor.Curp = dr["Curp"].ToString();

                                            if (Emisor.Columns.Contains("RegistroPatronal"))
                                                Nomina.Emisor.RegistroPatronal = dr["RegistroPatronal"].ToString();
                                        }
                                    }
                                    
                                    // The entity created here is replaced by one built per row, so
                                    // the last EntidadSNCF row wins. oNomina.Emisor and
                                    // Nomina.Emisor are the same object.
                                    if (ds.Tables.Contains("EntidadSNCF"))
                                    {
                                        oNomina.Emisor.EntidadSNCF = new EntidadSNCFEntity();

                                        foreach (DataRow dr in ds.Tables["EntidadSNCF"].Rows)
                                        {
                                            EntidadSNCFEntity EntidadSNCF = new EntidadSNCFEntity();

                                            if (ds.Tables["EntidadSNCF"].Columns.Contains("OrigenRecurso"))
                                                EntidadSNCF.OrigenRecurso = dr["OrigenRecurso"].ToString();

                                            if (ds.Tables["EntidadSNCF"].Columns.Contains("MontoRecursoPropio"))
                                                EntidadSNCF.MontoRecursoPropio = decimal.Parse(dr["MontoRecursoPropio"].ToString());

                                            Nomina.Emisor.EntidadSNCF = EntidadSNCF;
                                        }
                                    }

                                }

                                // Same fragment-to-DataSet technique as the issuer. The first
                                // nomina12:Receptor descendant is used, and its attributes become
                                // columns of table 0.
                                if (node.GetElementsByTagName("nomina12:Receptor").Count > 0)
                                {
                                    Nomina.Receptor = new ReceptorEntity();

                                    XmlNode xml = node.GetElementsByTagName("nomina12:Receptor").Item(0);
                                    XmlTextReader reader = new XmlTextReader(xml.OuterXml, XmlNodeType.Element, null);

                                    DataSet ds = new DataSet();
                                    ds.ReadXml(reader);

                                    DataTable Receptor = new DataTable();
                                    // Table 0 is taken directly. Unlike the Emisor branch, there
                                    // is no count check before indexing.
                                    Receptor = ds.Tables[0];
                                    foreach (DataRow dr in Receptor.Rows)
                                    {
                                        if (Receptor.Columns.Contains("ClaveEntFed"))
                                            Nomina.Receptor.ClaveEntFed = dr["ClaveEntFed"].ToString();

                                        if (Receptor.Columns.Contains("SalarioDiarioIntegrado"))
                                            Nomina.Receptor.SalarioDiarioIntegrado = decimal.Parse(dr["SalarioDiarioIntegrado"].ToString());

                                        if (Receptor.Columns.Contains("SalarioBaseCotApor"))
                                            Nomina.Receptor.SalarioBaseCotApor = decimal.Parse(dr["SalarioBaseCotApor"].ToString());

                                        if (Receptor.Columns.Contains("Banco"))
                                            Nomina.Receptor.Banco = dr["Banco"].ToString();
                                        
                                        if (Receptor.Columns.Contains("PeriodicidadPago"))
                                            Nomina.Receptor.PeriodicidadPago = dr["PeriodicidadPago"].ToString();

                                        if (Receptor.Columns.Contains("RiesgoPuesto"))
                                            Nomina.Receptor.RiesgoPuesto = dr["RiesgoPuesto"].ToString();

                                        if (Receptor.Columns.Contains("Puesto"))
                                            Nomina.Receptor.Puesto = dr["Puesto"].ToString();
                                        
                                        if (Receptor.Columns.Contains("Departamento"))
                                            Nomina.Receptor.Departamento = dr["Departamento"].ToString();

                                        if (Receptor.Columns.Contains("NumEmpleado"))
                                            Nomina.Receptor.NumEmpleado = dr["NumEmpleado"].ToString();

                                        if (Receptor.Columns.Contains("TipoRegimen"))
                                            Nomina.Receptor.TipoRegimen = dr["TipoRegimen"].ToString();

                                        if (Receptor.Columns.Contains("TipoJornada"))
                                            Nomina.Receptor.TipoJornada = dr["TipoJornada"].ToString();

                                        if (Receptor.Columns.Contains("Sindicalizado"))
                                            Nomina.Receptor.Sindicalizado = dr["Sindicalizado"].ToString();
                                        
                                        if (Receptor.Columns.Contains("TipoContrato"))
                                            Nomina.Receptor.TipoContrato = dr["TipoContrato"].ToString();

                                        // The column name includes the ü character, so the
                                        // attribute name in the XML must match it exactly for the
                                        // value to be copied.
                                        if (Receptor.Columns.Contains("Antigüedad"))
                                            Nomina.Receptor.Antigüedad = dr["Antigüedad"].ToString();

                                        // FechaInicioRelLaboral is parsed with the current
                                        // culture, the same way as the payroll dates above.
                                        if (Receptor.Columns.Contains("FechaInicioRelLaboral"))
                                            Nomina.Receptor.FechaInicioRelLaboral = DateTime.Parse(dr["FechaInicioRelLaboral"].ToString());

                                        if (Receptor.Columns.Contains("NumSeguridadSocial"))
                                            Nomina.Receptor.NumSeguridadSocial = dr["NumSeguridadSocial"].ToString();

                                        if (Receptor.Columns.Contains("Curp"))
                                            Nomina.Receptor.Curp = dr["Curp"].ToString();

                                        if (Receptor.Columns.Contains("CuentaBancaria"))
                                            Nomina.Receptor.CuentaBancaria = dr["CuentaBancaria"].ToString();
                                    }

                                    // SubContratacion rows are appended in document order. The
                                    // list stays null when the receiver has no SubContratacion
                                    // child.
                                    if (ds.Tables.Contains("SubContratacion"))
                                    {
                                        Nomina.Receptor.SubContrataciones = new List<SubContratacionEntity>();

                                        foreach (DataRow dr in ds.Tables["SubContratacion"].Rows)
                                        {
                                            SubContratacionEntity SubContratacion = new SubContratacionEntity();

                                            if (ds.Tables["SubContratacion"].Columns.Contains("RfcLabora"))
                                                SubContratacion.RfcLabora = dr["RfcLabora"].ToString();

                                            if (ds.Tables["SubContratacion"].Columns.Contains("PorcentajeTiempo"))
                                                SubContratacion.PorcentajeTiempo = decimal.Parse(dr["PorcentajeTiempo"].ToString());

                                            Nomina.Receptor.SubContrataciones.Add(SubContratacion);
                                        }
                                    }
                                }

                                // Perceptions are read straight from XML attributes rather than
                                // through a DataSet, because the switch statements below pick each
                                // attribute by name.
                                if (node.GetElementsByTagName("nomina12:Percepciones").Count > 0)
                                {
                                    Nomina.Percepciones = new PercepcionesEntity();

                                    XmlNode xml = node.GetElementsByTagName("nomina12:Percepciones").Item(0);

                                    // Attributes not named in the switch are ignored.
                                    // Convert.ToDecimal parses with the current culture and throws
                                    // on text that is not numeric.
                                    foreach (XmlAttribute nodenv in xml.Attributes)
                                    {
                                        switch (nodenv.Name)
                                        {
                                            case "TotalExento":
                                                Nomina.Percepciones.TotalExento = Convert.ToDecimal(nodenv.Value);
                                                break;
                                            case "TotalGravado":
                                                Nomina.Percepciones.TotalGravado = Convert.ToDecimal(nodenv.Value);
                                                break;
                                            case "TotalSueldos":
                                                Nomina.Percepciones.TotalSueldos = Convert.ToDecimal(nodenv.Value);
                                                break;
                                        }
                                    }

                                    // The list is created even when no Percepcion element exists,
                                    // so a consumer gets an empty list, not null.
                                    Nomina.Percepciones.Percepciones = new List<PercepcionEntity>();
                                    // The search covers the whole Nomina element, not just the
                                    // Percepciones element found above. The exact-name match keeps
                                    // nomina12:Percepciones itself out of the results.
                                    foreach (XmlNode nodepd in node.GetElementsByTagName("nomina12:Percepcion"))
                                    {
                                        PercepcionEntity per = new PercepcionEntity();
                                        
                                        foreach (XmlAttribute nodepde in nodepd.Attributes)
                                        {
                                            switch (nodepde.Name)
                                            {
                                                case "Clave":
                                                    per.Clave = nodepde.Value;
                                                    break;

                                                case "Concepto":
                                                    per.Concepto = nodepde.Value;
                                                    break;

                                                case "ImporteExento":
                                                    per.ImporteExento = Convert.ToDecimal(nodepde.Value);
                                                    break;

                                                case "ImporteGravado":
                                                    per.ImporteGravado = Convert.ToDecimal(nodepde.Value);
                                                    break;

                                                case "TipoPercepcion":
                                                    per.TipoPercepcion = nodepde.Value;
                                                    break;
                                            }
                                        }

                                        //horasExtra
                                        List<HorasExtraEntity> lidH = new List<HorasExtraEntity>();
                                        // Only direct children are checked. Each
                                        // nomina12:HorasExtra child becomes one entry, and Dias
                                        // and HorasExtra must be whole-number text for
                                        // Convert.ToInt32.
                                        foreach (XmlNode xmlNod in nodepd.ChildNodes)
                                        {
                                            if (xmlNod.Name.ToString() == "nomina12:HorasExtra")
                                            {
                                                HorasExtraEntity idH = new HorasExtraEntity();
                                                foreach (XmlAttribute xmlAtr in xmlNod.Attributes)
                                                {
                                                    switch (xmlAtr.Name)
                                                    {
                                                        case "TipoHoras":
                                                            idH.TipoHoras = xmlAtr.Value;
                                                            break;
                                                        case "Dias":
                                                            idH.Dias = Convert.ToInt32(xmlAtr.Value);
                                                            break;
                                                        case "HorasExtra":
                                                            idH.HorasExtra = Convert.ToInt32(xmlAtr.Value);
                                                            break;
                                                        case "ImportePagado":
                                                            idH.ImportePagado = Convert.ToDecimal(xmlAtr.Value);
                                                            break;
                                                    }
                                                }
                                                lidH.Add(idH);
                                            }
                                        }
                                        // HorasExtra is always set, to an empty list when the
                                        // perception has no overtime children.
                                        per.HorasExtra = lidH;

                                        //AccionesOTitulos
                                        foreach (XmlNode xmlNod in nodepd.ChildNodes)
                                        {
                                            // A perception holds a single AccionesOTitulos object,
                                            // so if several such children exist, the last one
                                            // processed wins. idH is reused here as a name for a
                                            // different type.
                                            if (xmlNod.Name.ToString() == "nomina12:AccionesOTitulos")
                                            {
                                                AccionesOTitulosEntity idH = new AccionesOTitulosEntity();
                                                foreach (XmlAttribute xmlAtr in xmlNod.Attributes)
                                                {
                                                    switch (xmlAtr.Name)
                                                    {
                                                        case "ValorMercado":
                                                            idH.ValorMercado = Convert.ToDecimal(xmlAtr.Value);
                                                            break;
                                                        case "PrecioAlOtorgarse":
                                                            idH.PrecioAlOtorgarse = Convert.ToDecimal(xmlAtr.Value);
                                                            break;
                                                    }
                                                }
                                                per.AccionesOTitulos = (idH);
                                            }
                                        }
                                        Nomina.Percepciones.Percepciones.Add(per);

                                    }

                                    
                                    // The search again covers the whole Nomina element. The
                                    // property holds one object, so with several matches the last
                                    // element's values are kept.
                                    foreach (XmlNode nodejbr in node.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                                    {
                                        JubilacionPensionRetiroEntity jbr = new JubilacionPensionRetiroEntity();
                                        
                                        foreach (XmlAttribute nodejbre in nodejbr.Attributes)
                                        {
                                            switch (nodejbre.Name)
                                            {
                                                case "TotalUnaExhibicion":
                                                    jbr.TotalUnaExhibicion = Convert.ToDecimal(nodejbre.Value);
                                                    break;
                                                case "TotalParcialidad":
                                                    jbr.TotalParcialidad = Convert.ToDecimal(nodejbre.Value);
                                                    break;
                                                case "MontoDiario":
                                                    jbr.MontoDiario = Convert.ToDecimal(nodejbre.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    jbr.IngresoAcumulable = Convert.ToDecimal(nodejbre.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    jbr.IngresoNoAcumulable = Convert.ToDecimal(nodejbre.Value);
                                                    break;
                                            }
                                        }
                                        Nomina.Percepciones.JubilacionPensionRetiro = jbr;
                                        
                                    }

                                    // Same last-wins rule as for pensions. NumAñosServicio goes
                                    // through Convert.ToInt32 and must be whole-number text.
                                    foreach (XmlNode nodesep in node.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                                    {
                                        SeparacionIndemnizacionEntity sep = new SeparacionIndemnizacionEntity();

                                        foreach (XmlAttribute nodesepe in nodesep.Attributes)
                                        {
                                            switch (nodesepe.Name)
                                            {
                                                case "NumAñosServicio":
                                                    sep.NumAñosServicio = Convert.ToInt32(nodesepe.Value);
                                                    break;
                                                case "TotalPagado":
                                                    sep.TotalPagado = Convert.ToDecimal(nodesepe.Value);
                                                    break;
                                                case "UltimoSueldoMensOrd":
                                                    sep.UltimoSueldoMensOrd = Convert.ToDecimal(nodesepe.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    sep.IngresoAcumulable = Convert.ToDecimal(nodesepe.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    sep.IngresoNoAcumulable = Convert.ToDecimal(nodesepe.Value);
                                                    break;
                                            }
                                        }

                                        Nomina.Percepciones.SeparacionIndemnizacion = sep;
                                    }

                                }
                            }
                        }
                    }
                    #endregion

                    // Reached only when the Nomina table had rows. Sections whose tables or
                    // elements were missing stay null on the returned entity.
                    return Nomina;
                }
                else return null;
            }
            catch (Exception e)
            {
                // Wrapping discards the original exception type and inner exception. Callers
                // receive a plain Exception whose message carries the old message and stack trace
                // joined by a newline.
                throw new Exception(e.Message + "\n" + e.StackTrace);
            }
            
        }

        
        /// <summary>
        /// Maps a one-letter comprobante type to its lower-case Spanish name. The code is
        /// upper-cased first, so "i" and "I" both give "ingreso". A null argument throws at
        /// ToUpper.
        /// </summary>
        private string GetTipoComprobante(string tipo)
        {
            switch (tipo.ToUpper())
            {
                case "P":
                    return "pago";
                case "I":
                    return "ingreso";
                case "E":
                    return "egreso";
                case "T":
                    return "traslado";
                // "N" yields "egreso", the same as "E", so callers cannot tell the two apart from
                // the result.
                case "N":
                    return "egreso";
                default:
                    // Unknown codes pass through in lower case, so "X" returns "x" and "Nomina"
                    // returns "nomina".
                    return tipo.ToLower();
            }
        }

        /// <summary>
        /// Returns the Spanish month name for the date's Month value, for example "Enero" for month
        /// 1 and "Diciembre" for month 12.
        /// </summary>
        private string GetMonthName(DateTime FechaPago)
        {
            switch (FechaPago.Month)
            {
                case 1:
                    return "Enero";
                case 2:
                    return "Febrero";
                case 3:
                    return "Marzo";
                case 4:
                    return "Abril";
                case 5:
                    return "Mayo";
                case 6:
                    return "Junio";
                case 7:
                    return "Julio";
                case 8:
                    return "Agosto";
                case 9:
                    return "Septiembre";
                case 10:
                    return "Octubre";
                case 11:
                    return "Noviembre";
                case 12:
                    return "Diciembre";
                default:
                    return null;
            }

        }

        
        /// <summary>
        /// Builds a key by concatenating, with no separators, RFC, employee number, start and end
        /// dates as eight-digit yyyyMMdd, UUID without hyphens, and payroll type without spaces.
        /// </summary>
        private string CrearClaveNomina(string RFC, string NumEmpleado, DateTime FechaInicial, DateTime FechaFin, string TipoNomina, string UUID)
        {
            try
            {
                // A null or empty type becomes an empty string, so the key simply ends after the
                // UUID. Spaces are stripped, so "O " becomes "O".
                if (!string.IsNullOrEmpty(TipoNomina))
                    TipoNomina = TipoNomina.ToString().Replace(" ", "");
                else
                    TipoNomina = string.Empty;

                // For example, RFC "R1", employee "7", UUID "ab-cd" and type "O" give "R17", then
                // the sixteen date digits, then "abcdO". A null UUID throws at Replace.
                string Clave = string.Format("{0}{1}{2}{3}{4}{5}", RFC, NumEmpleado, FechaInicial.ToString("yyyyMMdd"), FechaFin.ToString("yyyyMMdd"), UUID.Replace("-", string.Empty), TipoNomina);

                return Clave;
            }
            catch (Exception e)
            {
                
                // Only the message is kept when rethrowing, so the original type and stack trace
                // are lost to the caller.
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Adds at most one AddendaNumOrden row per call, holding the document's first non-blank
        /// numOrden value. The row is linked to the document through the UUID of the last gMaestra
        /// row.
        /// </summary>
        private void CargarAddenda(DataSet data, string XmlContent)
        {
            string NumOrden = string.Empty;
            XmlDocument Xml = new XmlDocument();

            try
            {
                // Text that cannot be parsed is ignored. The document then has no root, and the
                // check below skips all work.
                Xml.LoadXml(XmlContent);
            }
            catch (Exception) { }

            if (Xml != null && Xml.DocumentElement != null)
            {
                #region AddendaNumOrden
                XmlNodeList Nodes = Xml.GetElementsByTagName("numOrden");
                // The loop stops at the first element with non-blank text. If every element is
                // blank, NumOrden holds the last element's blank text and no row is added.
                foreach (XmlNode Node in Nodes)
                {
                    NumOrden = Node.InnerText;
                    if (!string.IsNullOrWhiteSpace(NumOrden))
                    {
                        break;
                    }
                }

                if (!string.IsNullOrWhiteSpace(NumOrden))
                {
                    // The numbering is based on the current row count, so CVE_ENC and NUM_DOC both
                    // become count plus one. A table already holding 2 rows gets a new row
                    // numbered 3.
                    int Consecutivo = data.Tables["AddendaNumOrden"].Rows.Count; 
                    int UltimoRegistro = data.Tables["gMaestra"].Rows.Count;
                    DataRow Registro = data.Tables["AddendaNumOrden"].NewRow();
                    Registro["CVE_ENC"] = Consecutivo + 1;
                    Registro["CVE_BLOQ"] = DBNull.Value;
                    Registro["NUM_DOC"] = Consecutivo + 1;
                    Registro["FHA_ALTA"] = DateTime.Now;
                    Registro["FHA_CAMBIO"] = DBNull.Value;
                    Registro["USUARIO"] = gUsuario.Login;
                    Registro["ULTIMOUSR"] = DBNull.Value;
                    Registro["ACTUALIZADO"] = DBNull.Value;
                    Registro["NUMDOCPADRE"] = 0;
                    Registro["BLQPADRE"] = 0;
                    Registro["CONT_ENC"] = 1;
                    Registro["numOrden"] = NumOrden;
                    // Uses the last gMaestra row, so the master row for this document must already
                    // be appended. An empty gMaestra makes the index -1 and throws.
                    Registro["UUID"] = data.Tables["gMaestra"].Rows[UltimoRegistro - 1]["UUID"].ToString();
                    // The row is added through its own Table reference, which is the
                    // AddendaNumOrden table it was created from.
                    Registro.Table.Rows.Add(Registro);
                }
                #endregion
            }
        }




        /// <summary>
        /// Adds one ValesDeDespensaENC header row per ValesDeDespensa element and one
        /// ValesDeDespensaDET row per Concepto in the first Conceptos element. Every error after
        /// XML loading is swallowed.
        /// </summary>
        private void CargarValesDeDespensa(DataSet data, string XmlContent)
        {
            XmlDocument Xml = new XmlDocument();
            try
            {
                // A parse failure leaves an empty document. The tag searches below then find
                // nothing, and indexing the missing Conceptos element throws into the swallowing
                // catch.
                Xml.LoadXml(XmlContent);
            }
            catch (Exception) { }
            // Rows added before an exception stay in the tables. A failure partway through leaves
            // the headers and any earlier detail rows already added, and the method returns
            // quietly.
            try
            {
                XmlNodeList nodeValesDeDespensa = Xml.GetElementsByTagName("valesdedespensa:ValesDeDespensa");

                foreach (XmlNode node in nodeValesDeDespensa)
                {
                    // Each header is numbered from the current row count, so consecutive elements
                    // get count plus one, count plus two and so on.
                    int ConsecutivoENC = data.Tables["ValesDeDespensaENC"].Rows.Count;
                    DataRow RegistroAddendaENC = data.Tables["ValesDeDespensaENC"].NewRow();
                    RegistroAddendaENC["CVE_ENC"] = ConsecutivoENC + 1;
                    RegistroAddendaENC["CVE_BLOQ"] = DBNull.Value;
                    RegistroAddendaENC["NUM_DOC"] = ConsecutivoENC + 1;
                    RegistroAddendaENC["FHA_ALTA"] = DateTime.Now;
                    RegistroAddendaENC["FHA_CAMBIO"] = DBNull.Value;
                    RegistroAddendaENC["USUARIO"] = gUsuario.Login;
                    RegistroAddendaENC["ULTIMOUSR"] = DBNull.Value;
                    RegistroAddendaENC["ACTUALIZADO"] = DBNull.Value;
                    RegistroAddendaENC["NUMDOCPADRE"] = 0;
                    RegistroAddendaENC["BLQPADRE"] = 0;
                    RegistroAddendaENC["CONT_ENC"] = 1;

                    foreach (XmlAttribute x in node.Attributes)
                    {
                        // Attribute names are compared in lower case, so "Total" and "total" both
                        // match. Their values go into columns with fixed mixed-case names.
                        switch (x.Name.ToLower())
                        {
                            case "version":
                                RegistroAddendaENC["version"] = Convert.ToDouble(x.Value);
                                break;
                            case "tipooperacion":
                                RegistroAddendaENC["tipoOperacion"] = x.Value;
                                break;
                            case "registropatronal":
                                RegistroAddendaENC["registroPatronal"] = x.Value;
                                break;
                            case "numerodecuenta":
                                RegistroAddendaENC["numeroDeCuenta"] = x.Value;
                                break;
                            case "total":
                                // The UUID is copied from the last gMaestra row only when the
                                // element has a total attribute. Without one, the header's UUID
                                // column keeps its default.
                                int UltimoRegistro = data.Tables["gMaestra"].Rows.Count;
                                RegistroAddendaENC["total"] = Convert.ToDouble(x.Value);
                                RegistroAddendaENC["UUID"] = data.Tables["gMaestra"].Rows[UltimoRegistro - 1]["UUID"].ToString();
                                break;
                        }
                    }
                
                    RegistroAddendaENC.Table.Rows.Add(RegistroAddendaENC);
                }

                XmlNodeList nodeConceptos = Xml.GetElementsByTagName("valesdedespensa:Conceptos");
                // Only the first Conceptos element is used. When there is none, indexing yields
                // null, the cast and call throw, and the catch ends the method.
                XmlNodeList nodeConcepto = ((XmlElement)nodeConceptos[0]).GetElementsByTagName("valesdedespensa:Concepto");

                foreach (XmlNode node in nodeConcepto)
                {
                    int ConsecutivoDET = data.Tables["ValesDeDespensaDET"].Rows.Count;
                    // Every detail row takes its NUM_DOC from the most recently added header. With
                    // several ValesDeDespensa elements, all concepts therefore attach to the last
                    // one.
                    int UltimoRegistroENC = data.Tables["ValesDeDespensaENC"].Rows.Count;
                    DataRow RegistroAddendaDET = data.Tables["ValesDeDespensaDET"].NewRow();
                    // idDet and CVE_ENC both get the detail table's row count plus one. A detail
                    // table holding 4 rows gives 5 to both.
                    RegistroAddendaDET["idDet"] = Convert.ToInt32(ConsecutivoDET + 1);
                    RegistroAddendaDET["CVE_BLOQ"] = DBNull.Value;
                    RegistroAddendaDET["CVE_ENC"] = ConsecutivoDET + 1;
                    RegistroAddendaDET["NUM_DOC"] = data.Tables["ValesDeDespensaENC"].Rows[UltimoRegistroENC - 1]["NUM_DOC"];
                    RegistroAddendaDET["FHA_ALTA"] = DateTime.Now;
                    RegistroAddendaDET["FHA_CAMBIO"] = DBNull.Value;
                    RegistroAddendaDET["ACTUALIZADO"] = DBNull.Value;
                    RegistroAddendaDET["USUARIO"] = gUsuario.Login;
                    RegistroAddendaDET["CONT_ENC"] = 1;

                    foreach (XmlAttribute x in node.Attributes)
                    {
                        switch (x.Name.ToLower())
                        {
                            case "identificador":
                                RegistroAddendaDET["identificador"] = x.Value;
                                break;
                            case "fecha":
                                RegistroAddendaDET["fecha"] = Convert.ToDateTime(x.Value);
                                break;
                            case "rfc":
                                RegistroAddendaDET["rfc"] = x.Value;
                                break;
                            case "curp":
                                RegistroAddendaDET["curp"] = x.Value;
                                break;
                            case "nombre":
                                RegistroAddendaDET["nombre"] = x.Value;
                                break;
                            case "numseguridadsocial":
                                RegistroAddendaDET["numSeguridadSocial"] = x.Value;
                                break;
                            case "importe":
                                RegistroAddendaDET["importe"] = Convert.ToDouble(x.Value);
                                break;
                        }

                    }

                    // The row is added after all its attributes are set, so a conversion failure
                    // leaves this concept and all later ones out of the table.
                    RegistroAddendaDET.Table.Rows.Add(RegistroAddendaDET);

                }

            }
            catch (Exception) { }
        }
    }
}
