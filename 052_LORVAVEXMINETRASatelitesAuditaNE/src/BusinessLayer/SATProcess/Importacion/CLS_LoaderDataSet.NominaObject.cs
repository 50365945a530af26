/*
 * Turns a parsed payroll CFDI into objects and rows. CreateNomina12Object fills a payroll 1.2
 * complement entity in two passes: first from the tables a DataSet holds (Nomina, Deducciones,
 * Deduccion, Incapacidad, OtroPago and their nested rows), then from the nomina12 XML elements
 * found in the Comprobante's Complemento.Any list (Emisor, Receptor, Percepciones). Small helpers
 * map comprobante type letters to words, give Spanish month names and build a composite payroll
 * key string. CargarAddenda and CargarEstadoDeCuentaCombustible append rows to tables of a
 * caller's DataSet and copy the UUID from the last row of its gMaestra table, so that row must be
 * added before either is called.
 */
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Returns null when Ds is null or has no Nomina table with at least one row; otherwise
        /// returns one entity whose header values and deduction totals come only from row 0 of
        /// their tables. Every failure, including the deliberate one for a missing Deduccion table,
        /// leaves through the catch at the end as a plain Exception.
        /// </summary>
        private CFDLib.Entities.Complementos.Nomina12.NominaEntity CreateNomina12Object(DataSet Ds, Comprobante Comprobante)
        {
            try
            {
                // Nomina12Comp below is the same reference as item, so writes made through either
                // name land on the one object that is returned.
                CFDLib.Entities.Complementos.Nomina12.NominaEntity item = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();
                if (Ds != null)
                {
                    if (Ds.Tables.Contains("Nomina") && Ds.Tables["Nomina"].Rows.Count > 0)
                    {
                        var Nomina12Comp = item;
                        // Text fields are copied without a DBNull check; DBNull.ToString() gives
                        // an empty string, so a null cell becomes "" rather than being skipped.
                        if (Ds.Tables["Nomina"].Columns.Contains("Version"))
                            Nomina12Comp.Version = Ds.Tables["Nomina"].Rows[0]["Version"].ToString();
                        if (Ds.Tables["Nomina"].Columns.Contains("TipoNomina"))
                            Nomina12Comp.TipoNomina = Ds.Tables["Nomina"].Rows[0]["TipoNomina"].ToString();
                        // Amounts are skipped on DBNull and otherwise parsed from the cell's
                        // string with Convert.ToDecimal, which follows the current thread culture.
                        if (Ds.Tables["Nomina"].Columns.Contains("TotalPercepciones") && Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"] != DBNull.Value)
                            Nomina12Comp.TotalPercepciones = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"].ToString());
                        if (Ds.Tables["Nomina"].Columns.Contains("TotalDeducciones") && Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"] != DBNull.Value)
                            Nomina12Comp.TotalDeducciones = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"].ToString());
                        if (Ds.Tables["Nomina"].Columns.Contains("TotalOtrosPagos") && Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"] != DBNull.Value)
                            Nomina12Comp.TotalOtrosPagos = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"].ToString());
                        if (Ds.Tables["Nomina"].Columns.Contains("NumDiasPagados") && Ds.Tables["Nomina"].Rows[0]["NumDiasPagados"] != DBNull.Value)
                            Nomina12Comp.NumDiasPagados = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["NumDiasPagados"].ToString());
                        // The dates have no DBNull check; an empty cell reaches DateTime.Parse as
                        // "" and fails, and any text is read using the current culture.
                        if (Ds.Tables["Nomina"].Columns.Contains("FechaInicialPago"))
                            Nomina12Comp.FechaInicialPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaInicialPago"].ToString());
                        if (Ds.Tables["Nomina"].Columns.Contains("FechaFinalPago"))
                            Nomina12Comp.FechaFinalPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaFinalPago"].ToString());
                        if (Ds.Tables["Nomina"].Columns.Contains("FechaPago"))
                            Nomina12Comp.FechaPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaPago"].ToString());
                        // Deducciones is built only when its table has rows, and once it is built
                        // a Deduccion table with rows becomes mandatory.
                        if (Ds.Tables.Contains("Deducciones") && Ds.Tables["Deducciones"].Rows.Count > 0)
                        {
                            Nomina12Comp.Deducciones = new CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity();
                            if (Ds.Tables["Deducciones"].Columns.Contains("TotalImpuestosRetenidos") && Ds.Tables["Deducciones"].Rows[0]["TotalImpuestosRetenidos"] != DBNull.Value)
                                Nomina12Comp.Deducciones.TotalImpuestosRetenidos = Convert.ToDecimal(Ds.Tables["Deducciones"].Rows[0]["TotalImpuestosRetenidos"].ToString());
                            if (Ds.Tables["Deducciones"].Columns.Contains("TotalOtrasDeducciones") && Ds.Tables["Deducciones"].Rows[0]["TotalOtrasDeducciones"] != DBNull.Value)
                                Nomina12Comp.Deducciones.TotalOtrasDeducciones = Convert.ToDecimal(Ds.Tables["Deducciones"].Rows[0]["TotalOtrasDeducciones"].ToString());
                            // The loop takes every row of the Deduccion table, not only the
                            // children of row 0 of Deducciones, because ReadXml puts all Deduccion
                            // elements of the document into one table.
                            if (Ds.Tables.Contains("Deduccion") && Ds.Tables["Deduccion"].Rows.Count > 0)
                            {
                                Nomina12Comp.Deducciones.Deducciones = new List<CFDLib.Entities.Complementos.Nomina12.DeduccionEntity>();
                                foreach (DataRow dr in Ds.Tables["Deduccion"].Rows)
                                {
                                    CFDLib.Entities.Complementos.Nomina12.DeduccionEntity item_Deduccion_Deducciones = new CFDLib.Entities.Complementos.Nomina12.DeduccionEntity();
                                    // Column checks run against the table schema, so a row lacking
                                    // a value in an existing column still goes through the same
                                    // assignments.
                                    if (Ds.Tables["Deduccion"].Columns.Contains("Clave"))
                                        item_Deduccion_Deducciones.Clave = dr["Clave"].ToString();
                                    if (Ds.Tables["Deduccion"].Columns.Contains("Concepto"))
                                        item_Deduccion_Deducciones.Concepto = dr["Concepto"].ToString();
                                    if (Ds.Tables["Deduccion"].Columns.Contains("Importe") && dr["Importe"] != DBNull.Value)
                                        item_Deduccion_Deducciones.Importe = Convert.ToDecimal(dr["Importe"].ToString());
                                    if (Ds.Tables["Deduccion"].Columns.Contains("TipoDeduccion"))
                                        item_Deduccion_Deducciones.TipoDeduccion = dr["TipoDeduccion"].ToString();
                                    Nomina12Comp.Deducciones.Deducciones.Add(item_Deduccion_Deducciones);
                                }
                            }
                            else
                            { throw new Exception("Este archivo no tiene nodo deduccion."); }
                        }

                        // Both the container table and the item table must exist and the item
                        // table must have rows; otherwise Incapacidades is left as the entity
                        // created it.
                        if (Ds.Tables.Contains("Incapacidades") && Ds.Tables.Contains("Incapacidad") && Ds.Tables["Incapacidad"].Rows.Count > 0)
                        {
                            Nomina12Comp.Incapacidades = new List<CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity>();
                            foreach (DataRow dr in Ds.Tables["Incapacidad"].Rows)
                            {
                                CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity item_Nomina12Comp_Incapacidades = new CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity();
                                if (Ds.Tables["Incapacidad"].Columns.Contains("ImporteMonetario") && dr["ImporteMonetario"] != DBNull.Value)
                                    item_Nomina12Comp_Incapacidades.ImporteMonetario = Convert.ToDecimal(dr["ImporteMonetario"].ToString());
                                // The text is trimmed, parsed as decimal and cast to int, so "3.0"
                                // gives 3 and "2.7" gives 2, since the cast drops the fraction.
                                if (Ds.Tables["Incapacidad"].Columns.Contains("DiasIncapacidad") && dr["DiasIncapacidad"] != DBNull.Value)
                                    item_Nomina12Comp_Incapacidades.DiasIncapacidad = (int)Convert.ToDecimal(dr["DiasIncapacidad"].ToString().Trim());
                                if (Ds.Tables["Incapacidad"].Columns.Contains("TipoIncapacidad"))
                                    item_Nomina12Comp_Incapacidades.TipoIncapacidad = dr["TipoIncapacidad"].ToString();
                                Nomina12Comp.Incapacidades.Add(item_Nomina12Comp_Incapacidades);
                            }
                        }
                        // Same gate as Incapacidades: every OtroPago row becomes one entry,
                        // whatever OtrosPagos row it sits under.
                        if (Ds.Tables.Contains("OtrosPagos") && Ds.Tables.Contains("OtroPago") && Ds.Tables["OtroPago"].Rows.Count > 0)
                        {
                            Nomina12Comp.OtrosPagos = new List<CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity>();
                            foreach (DataRow dr in Ds.Tables["OtroPago"].Rows)
                            {
                                CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity item_Nomina12Comp_OtroPago = new CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity();
                                if (Ds.Tables["OtroPago"].Columns.Contains("TipoOtroPago"))
                                    item_Nomina12Comp_OtroPago.TipoOtroPago = dr["TipoOtroPago"].ToString();
                                if (Ds.Tables["OtroPago"].Columns.Contains("Clave"))
                                    item_Nomina12Comp_OtroPago.Clave = dr["Clave"].ToString();
                                if (Ds.Tables["OtroPago"].Columns.Contains("Concepto"))
                                    item_Nomina12Comp_OtroPago.Concepto = dr["Concepto"].ToString();
                                if (Ds.Tables["OtroPago"].Columns.Contains("Importe") && dr["Importe"] != DBNull.Value)
                                    item_Nomina12Comp_OtroPago.Importe = Convert.ToDecimal(dr["Importe"].ToString());
                                // Each OtroPago takes its subsidy only from the SubsidioAlEmpleo
                                // rows nested under it. After the loop the last one's value remains.
                                if (Ds.Tables.Contains("SubsidioAlEmpleo"))
                                {

                                    // The relation name follows the Parent_Child form that
                                    // DataSet.ReadXml gives nested elements; the table check above
                                    // guards the call so it only runs when nested SubsidioAlEmpleo
                                    // elements were inferred.
                                    foreach (DataRow dr1 in dr.GetChildRows("OtroPago_SubsidioAlEmpleo"))
                                    {
                                        CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity item_Nomina12Comp_SubsidioAlEmpleo = new CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity();
                                        if (Ds.Tables["SubsidioAlEmpleo"].Columns.Contains("SubsidioCausado") && dr1["SubsidioCausado"] != DBNull.Value)
                                            item_Nomina12Comp_SubsidioAlEmpleo.SubsidioCausado = Convert.ToDecimal(dr1["SubsidioCausado"].ToString());
                                        // Assigned inside the loop, so with no child rows the
                                        // property is not touched.
                                        item_Nomina12Comp_OtroPago.SubsidioAlEmpleo = item_Nomina12Comp_SubsidioAlEmpleo;
                                    }
                                }
                                // Works the same way as SubsidioAlEmpleo. The last
                                // CompensacionSaldosAFavor row nested under this OtroPago is kept.
                                if (Ds.Tables.Contains("CompensacionSaldosAFavor"))
                                {
                                    foreach (DataRow dr1 in dr.GetChildRows("OtroPago_CompensacionSaldosAFavor"))
                                    {
                                        CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity item_Nomina12Comp_CompensacionSaldosAFavor = new CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity();
                                        if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("SaldoAFavor") && dr1["SaldoAFavor"] != DBNull.Value)
                                            item_Nomina12Comp_CompensacionSaldosAFavor.SaldoAFavor = Convert.ToDecimal(dr1["SaldoAFavor"].ToString());
                                        // The column name contains ñ and must match the attribute
                                        // name exactly, since DataColumn lookups here are by name.
                                        if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("Año") && dr1["Año"] != DBNull.Value)
                                            item_Nomina12Comp_CompensacionSaldosAFavor.Año = Convert.ToInt32(dr1["Año"].ToString());
                                        if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("RemanenteSalFav") && dr1["RemanenteSalFav"] != DBNull.Value)
                                            item_Nomina12Comp_CompensacionSaldosAFavor.RemanenteSalFav = Convert.ToDecimal(dr1["RemanenteSalFav"].ToString());
                                        item_Nomina12Comp_OtroPago.CompensacionSaldosAFavor = item_Nomina12Comp_CompensacionSaldosAFavor;
                                    }
                                }
                                Nomina12Comp.OtrosPagos.Add(item_Nomina12Comp_OtroPago);
                            }
                        }


                        #region Complemento Nomina 1.2
                        // Only Any is checked for null; Comprobante and its Complemento must
                        // already be non-null, or the resulting exception is wrapped like any
                        // other.
                        if (Comprobante.Complemento.Any != null)
                        {
                            if (Comprobante.Complemento.Any.Count > 0)
                            {

                                // Each entry of Any is cast to XmlElement by the foreach, so the
                                // list is expected to hold only elements.
                                foreach (XmlElement item_any in Comprobante.Complemento.Any)
                                {

                                    // The match is on the qualified name, prefix included, so a
                                    // payroll element written with any prefix other than nomina12
                                    // is passed over.
                                    if (item_any.Name == "nomina12:Nomina")
                                    {
                                        #region Emisor
                                        
                                        // GetElementsByTagName searches all descendants of the
                                        // payroll element by qualified name, and only the first
                                        // Emisor found is read.
                                        if (item_any.GetElementsByTagName("nomina12:Emisor").Count > 0)
                                        {                                            
                                            item.Emisor = new CFDLib.Entities.Complementos.Nomina12.EmisorEntity();
                                            
                                            // The element's OuterXml is parsed on its own as an
                                            // XML fragment, giving a small DataSet whose first
                                            // table is the Emisor itself, with its attributes as
                                            // columns.
                                            XmlTextReader XTR = new XmlTextReader(item_any.GetElementsByTagName("nomina12:Emisor").Item(0).OuterXml, XmlNodeType.Element, null);
                                            DataSet ds = new DataSet();
                                            // ReadXml infers one table per element kind, so nested
                                            // EntidadSNCF elements land in their own table rather
                                            // than in Tables[0].
                                            ds.ReadXml(XTR);
                                            if (ds.Tables.Count > 0)
                                            {
                                                DataTable dt = new DataTable();
                                                dt = ds.Tables[0];
                                                // One Emisor gives one row; if several rows were
                                                // present, each would overwrite the same fields and
                                                // the last would remain.
                                                foreach (DataRow dr in dt.Rows)
                                                {
                                                    if (dt.Columns.Contains("RfcPatronOrigen"))
                                                        item.Emisor.RfcPatronOrigen = dr["RfcPatronOrigen"].ToString();
                                                    if (dt.Columns.Contains("Curp"))
                                                        item.Emisor.Curp = dr["Curp"].ToString();

                                                    if (dt.Columns.Contains("RegistroPatronal"))
                                                        item.Emisor.RegistroPatronal = dr["RegistroPatronal"].ToString();
                                                }
                                            }

                                            // Nomina12Comp.Emisor is the object just created on
                                            // item; the empty entity set first stays when the
                                            // table has no rows, otherwise the last row replaces
                                            // it.
                                            if (ds.Tables.Contains("EntidadSNCF"))
                                            {
                                                Nomina12Comp.Emisor.EntidadSNCF = new CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity();
                                                foreach (DataRow dr in ds.Tables["EntidadSNCF"].Rows)
                                                {
                                                    CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity item_Nomina12Comp_Emisor_EntidadSNCF = new CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity();
                                                    if (ds.Tables["EntidadSNCF"].Columns.Contains("OrigenRecurso"))
                                                        item_Nomina12Comp_Emisor_EntidadSNCF.OrigenRecurso = dr["OrigenRecurso"].ToString();
                                                    if (ds.Tables["EntidadSNCF"].Columns.Contains("MontoRecursoPropio") && dr["MontoRecursoPropio"] != DBNull.Value)
                                                        item_Nomina12Comp_Emisor_EntidadSNCF.MontoRecursoPropio = Convert.ToDecimal(dr["MontoRecursoPropio"].ToString());
                                                    Nomina12Comp.Emisor.EntidadSNCF = item_Nomina12Comp_Emisor_EntidadSNCF;
                                                }
                                            }
                                        }                                        
                                        #endregion

                                        #region Receptor
                                        // Unlike Emisor, there is no Tables.Count check here, so
                                        // Tables[0] is assumed to exist once a Receptor element is
                                        // found.
                                        if (item_any.GetElementsByTagName("nomina12:Receptor").Count > 0)
                                        {
                                            item.Receptor = new CFDLib.Entities.Complementos.Nomina12.ReceptorEntity();
                                            XmlTextReader XTR = new XmlTextReader(item_any.GetElementsByTagName("nomina12:Receptor").Item(0).OuterXml, XmlNodeType.Element, null);
                                            DataSet ds = new DataSet();
                                            ds.ReadXml(XTR);
                                            // The DataTable created here is replaced right away by
                                            // the parsed table; only Tables[0] is read.
                                            DataTable dt = new DataTable();
                                            dt = ds.Tables[0];
                                            foreach (DataRow dr in dt.Rows)
                                            {
                                                if (dt.Columns.Contains("ClaveEntFed"))
                                                    item.Receptor.ClaveEntFed = dr["ClaveEntFed"].ToString();
                                                if (dt.Columns.Contains("SalarioDiarioIntegrado") && dr["SalarioDiarioIntegrado"] != DBNull.Value)
                                                    item.Receptor.SalarioDiarioIntegrado = Convert.ToDecimal(dr["SalarioDiarioIntegrado"].ToString());
                                                if (dt.Columns.Contains("SalarioBaseCotApor") && dr["SalarioBaseCotApor"] != DBNull.Value)
                                                    item.Receptor.SalarioBaseCotApor = Convert.ToDecimal(dr["SalarioBaseCotApor"].ToString());
                                                if (dt.Columns.Contains("Banco"))
                                                    item.Receptor.Banco = dr["Banco"].ToString();
                                                if (dt.Columns.Contains("PeriodicidadPago"))
                                                    item.Receptor.PeriodicidadPago = dr["PeriodicidadPago"].ToString();
                                                if (dt.Columns.Contains("RiesgoPuesto"))
                                                    item.Receptor.RiesgoPuesto = dr["RiesgoPuesto"].ToString();
                                                if (dt.Columns.Contains("Puesto"))
                                                    item.Receptor.Puesto = dr["Puesto"].ToString();
                                                if (dt.Columns.Contains("Departamento"))
                                                    item.Receptor.Departamento = dr["Departamento"].ToString();
                                                if (dt.Columns.Contains("NumEmpleado"))
                                                    item.Receptor.NumEmpleado = dr["NumEmpleado"].ToString();
                                                if (dt.Columns.Contains("TipoRegimen"))
                                                    item.Receptor.TipoRegimen = dr["TipoRegimen"].ToString();
                                                if (dt.Columns.Contains("TipoJornada"))
                                                    item.Receptor.TipoJornada = dr["TipoJornada"].ToString();
                                                if (dt.Columns.Contains("Sindicalizado"))
                                                    item.Receptor.Sindicalizado = dr["Sindicalizado"].ToString();
                                                if (dt.Columns.Contains("TipoContrato"))
                                                    item.Receptor.TipoContrato = dr["TipoContrato"].ToString();

                                                // Seniority is kept as the raw attribute text, with
                                                // no parsing.
                                                if (dt.Columns.Contains("Antigüedad"))
                                                    item.Receptor.Antigüedad = dr["Antigüedad"].ToString();

                                                // As with the header dates, a present but empty
                                                // value reaches DateTime.Parse as "".
                                                if (dt.Columns.Contains("FechaInicioRelLaboral"))
                                                    item.Receptor.FechaInicioRelLaboral = DateTime.Parse(dr["FechaInicioRelLaboral"].ToString());

                                                if (dt.Columns.Contains("NumSeguridadSocial"))
                                                    item.Receptor.NumSeguridadSocial = dr["NumSeguridadSocial"].ToString();
                                                if (dt.Columns.Contains("Curp"))
                                                    item.Receptor.Curp = dr["Curp"].ToString();
                                                if (dt.Columns.Contains("CuentaBancaria"))
                                                    item.Receptor.CuentaBancaria = dr["CuentaBancaria"].ToString();
                                            }

                                            // Every SubContratacion row inferred from this
                                            // Receptor fragment is added; the list is created only
                                            // when that table exists.
                                            if (ds.Tables.Contains("SubContratacion"))
                                            {
                                                item.Receptor.SubContrataciones = new List<CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity>();
                                                foreach (DataRow dr in ds.Tables["SubContratacion"].Rows)
                                                {
                                                    CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity item_Nomina12Comp_Receptor_SubContrataciones = new CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity();
                                                    if (ds.Tables["SubContratacion"].Columns.Contains("RfcLabora"))
                                                        item_Nomina12Comp_Receptor_SubContrataciones.RfcLabora = dr["RfcLabora"].ToString();
                                                    if (ds.Tables["SubContratacion"].Columns.Contains("PorcentajeTiempo") && dr["PorcentajeTiempo"] != DBNull.Value)
                                                        item_Nomina12Comp_Receptor_SubContrataciones.PorcentajeTiempo = Convert.ToDecimal(dr["PorcentajeTiempo"].ToString());
                                                    // Nomina12Comp.Receptor and item.Receptor are the
                                                    // same object, so the rows join the list created
                                                    // just above.
                                                    Nomina12Comp.Receptor.SubContrataciones.Add(item_Nomina12Comp_Receptor_SubContrataciones);
                                                }
                                            }
                                        }
                                        #endregion

                                        #region Percepciones
                                        // Percepciones is read straight from XML attributes rather
                                        // than through a DataSet, and only the first matching
                                        // element supplies the three totals; attributes with other
                                        // names are ignored.
                                        if (item_any.GetElementsByTagName("nomina12:Percepciones").Count > 0)
                                        {
                                            item.Percepciones = new CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity();
                                            foreach (XmlAttribute item_atributos in item_any.GetElementsByTagName("nomina12:Percepciones").Item(0).Attributes)
                                            {
                                                switch (item_atributos.Name)
                                                {
                                                    // Totals use Convert.ToDecimal on the attribute
                                                    // text, so a value that is not a number throws and
                                                    // the whole method fails.
                                                    case "TotalExento": item.Percepciones.TotalExento = Convert.ToDecimal(item_atributos.Value); break;
                                                    case "TotalGravado": item.Percepciones.TotalGravado = Convert.ToDecimal(item_atributos.Value); break;
                                                    case "TotalSueldos": item.Percepciones.TotalSueldos = Convert.ToDecimal(item_atributos.Value); break;
                                                    default: break;
                                                }
                                            }

                                            item.Percepciones.Percepciones = new List<CFDLib.Entities.Complementos.Nomina12.PercepcionEntity>();
                                            // The tag name must equal "nomina12:Percepcion"
                                            // exactly, so the Percepciones container is not
                                            // matched; every Percepcion under the payroll element
                                            // is collected into one list.
                                            foreach (XmlNode XML in item_any.GetElementsByTagName("nomina12:Percepcion"))
                                            {
                                                CFDLib.Entities.Complementos.Nomina12.PercepcionEntity item_Nomina12Comp_Percepciones_Percepciones = new CFDLib.Entities.Complementos.Nomina12.PercepcionEntity();
                                                foreach (XmlAttribute item_atributos in XML.Attributes)
                                                {
                                                    switch (item_atributos.Name)
                                                    {
                                                        case "Clave": item_Nomina12Comp_Percepciones_Percepciones.Clave = item_atributos.Value; break;
                                                        case "Concepto": item_Nomina12Comp_Percepciones_Percepciones.Concepto = item_atributos.Value; break;
                                                        case "ImporteExento": item_Nomina12Comp_Percepciones_Percepciones.ImporteExento = Convert.ToDecimal(item_atributos.Value); break;
                                                        case "ImporteGravado": item_Nomina12Comp_Percepciones_Percepciones.ImporteGravado = Convert.ToDecimal(item_atributos.Value); break;
                                                        case "TipoPercepcion": item_Nomina12Comp_Percepciones_Percepciones.TipoPercepcion = item_atributos.Value; break;
                                                        default: break;
                                                    }

                                                }
                                                    // Only direct children are scanned, and the list is
                                                    // always assigned, so a Percepcion without overtime
                                                    // gets an empty list.
                                                    List<CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity> _HorasExtra = new List<CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity>();
                                                    foreach (XmlNode item_XmlNode in XML.ChildNodes)
                                                    {
                                                        if (item_XmlNode.Name.ToString() == "nomina12:HorasExtra")
                                                        {
                                                            CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity horasextra = new CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity();
                                                            foreach (XmlAttribute item_atributos in item_XmlNode.Attributes)
                                                            {
                                                                switch (item_atributos.Name)
                                                                {
                                                                    case "TipoHoras": horasextra.TipoHoras = item_atributos.Value; break;
                                                                    // Days and hours use Convert.ToInt32 on the text, so
                                                                    // a value such as "1.5" throws instead of being
                                                                    // rounded.
                                                                    case "Dias": horasextra.Dias = Convert.ToInt32(item_atributos.Value); break;
                                                                    case "HorasExtra": horasextra.HorasExtra = Convert.ToInt32(item_atributos.Value); break;
                                                                    case "ImportePagado": horasextra.ImportePagado = Convert.ToDecimal(item_atributos.Value); break;
                                                                    default: break;
                                                                }
                                                            }
                                                            _HorasExtra.Add(horasextra);
                                                        }
                                                    }
                                                    item_Nomina12Comp_Percepciones_Percepciones.HorasExtra = _HorasExtra;

                                                    // A second pass over the same children picks up
                                                    // AccionesOTitulos; if several appear, the last one
                                                    // assigned remains.
                                                    foreach (XmlNode item_XmlNode in XML.ChildNodes)
                                                    {
                                                        if (item_XmlNode.Name.ToString() == "nomina12:AccionesOTitulos")
                                                        {
                                                            CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity AccionesOTitulos = new CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity();
                                                            foreach (XmlAttribute item_atributos in item_XmlNode.Attributes)
                                                            {
                                                                switch (item_atributos.Name)
                                                                {
                                                                    case "ValorMercado": AccionesOTitulos.ValorMercado = Convert.ToDecimal(item_atributos.Value); break;
                                                                    case "PrecioAlOtorgarse": AccionesOTitulos.PrecioAlOtorgarse = Convert.ToDecimal(item_atributos.Value); break;
                                                                    default: break;
                                                                }
                                                            }
                                                            item_Nomina12Comp_Percepciones_Percepciones.AccionesOTitulos = AccionesOTitulos;
                                                        }
                                                    }                                                
                                               
                                                item.Percepciones.Percepciones.Add(item_Nomina12Comp_Percepciones_Percepciones);
                                            }

                                            #region JubilacionPensionRetiro
                                            // Each match replaces the previous value, so with
                                            // several JubilacionPensionRetiro elements only the
                                            // last one is kept on Percepciones.
                                            if (item_any.GetElementsByTagName("nomina12:JubilacionPensionRetiro").Count > 0)
                                            {
                                                foreach (XmlNode XML in item_any.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                                                {
                                                    CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity JubilacionPensionRetiro = new CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity();

                                                    foreach (XmlAttribute item_atributos in XML.Attributes)
                                                    {
                                                        switch (item_atributos.Name)
                                                        {
                                                            case "TotalUnaExhibicion": JubilacionPensionRetiro.TotalUnaExhibicion = Convert.ToDecimal(item_atributos.Value); break;
                                                            case "TotalParcialidad": JubilacionPensionRetiro.TotalParcialidad = Convert.ToDecimal(item_atributos.Value); break;
                                                            case "MontoDiario": JubilacionPensionRetiro.MontoDiario = Convert.ToDecimal(item_atributos.Value); break;
                                                            case "IngresoAcumulable": JubilacionPensionRetiro.IngresoAcumulable = Convert.ToDecimal(item_atributos.Value); break;
                                                            case "IngresoNoAcumulable": JubilacionPensionRetiro.IngresoNoAcumulable = Convert.ToDecimal(item_atributos.Value); break;
                                                            default: break;
                                                        }
                                                    }


                                                    item.Percepciones.JubilacionPensionRetiro = JubilacionPensionRetiro;


                                                }
                                            }
                                            #endregion JubilacionPensionRetiro

                                            #region SeparacionIndemnizacion
                                            // Handled the same way as JubilacionPensionRetiro: the
                                            // last match wins, and the service years must be
                                            // integer text.
                                            if (item_any.GetElementsByTagName("nomina12:SeparacionIndemnizacion").Count > 0)
                                            {
                                                foreach (XmlNode XML in item_any.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                                                {
                                                    CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity SeparacionIndemnizacion = new CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity();
                                                    foreach (XmlAttribute item_atributos in XML.Attributes)
                                                    {
                                                        switch (item_atributos.Name)
                                                        {
                                                            case "NumAñosServicio": SeparacionIndemnizacion.NumAñosServicio = Convert.ToInt32(item_atributos.Value); break;
                                                            case "TotalPagado": SeparacionIndemnizacion.TotalPagado = Convert.ToDecimal(item_atributos.Value); break;
                                                            case "UltimoSueldoMensOrd": SeparacionIndemnizacion.UltimoSueldoMensOrd = Convert.ToDecimal(item_atributos.Value); break;
                                                            case "IngresoAcumulable": SeparacionIndemnizacion.IngresoAcumulable = Convert.ToDecimal(item_atributos.Value); break;
                                                            case "IngresoNoAcumulable": SeparacionIndemnizacion.IngresoNoAcumulable = Convert.ToDecimal(item_atributos.Value); break;
                                                            default: break;
                                                        }
                                                    }

                                                    item.Percepciones.SeparacionIndemnizacion = SeparacionIndemnizacion;

                                                }
                                            }
                                            #endregion SeparacionIndemnizacion
                                        }
                                        #endregion
                                    }
                                }                                
                            }
                        }
                        #endregion
                    }
                    else { return null; }
                }
                else { return null; }
                // Reached only when the Nomina table had rows; parts with no source data stay as
                // the new entity left them.
                return item;
                
            }
            catch (Exception ex)
            {
                // Callers get a plain Exception whose message joins the original message and its
                // stack trace text; the original exception is not passed as InnerException, and
                // the original type is lost.
                throw new Exception(ex.Message + "\n" + ex.StackTrace);
            }
        }
        #region Asignar Valores a Columnas
        /// <summary>
        /// Maps the one-letter comprobante type to a lowercase word, case-insensitively: "i" gives
        /// "ingreso". "N" gives "egreso", the same as "E", and any other text is returned
        /// lowercased, so "Ingreso" gives "ingreso". A null tipo throws at ToUpper.
        /// </summary>
        public string GetTipoComprobante(string tipo)
        {
            string retorna = "";
            switch (tipo.ToUpper())
            {
                case "P":
                    retorna = "pago";
                    break;
                case "I":
                    retorna = "ingreso";
                    break;
                case "E":
                    retorna = "egreso";
                    break;
                case "T":
                    retorna = "traslado";
                    break;
                case "N":
                    retorna = "egreso";
                    break;
                default:
                    retorna = tipo.ToLower();
                    break;
            }

            return retorna;
        }              
        /// <summary>
        /// Returns the Spanish month name for the date's month; DateTime.Month is always 1 to 12,
        /// so the null default is never reached.
        /// </summary>
        private string GetMonthName(DateTime FechaPago)
        {
            switch (FechaPago.Month)
            {
                case 1: return "Enero"; break;
                case 2: return "Febrero"; break;
                case 3: return "Marzo"; break;
                case 4: return "Abril"; break;
                case 5: return "Mayo"; break;
                case 6: return "Junio"; break;
                case 7: return "Julio"; break;
                case 8: return "Agosto"; break;
                case 9: return "Septiembre"; break;
                case 10: return "Octubre"; break;
                case 11: return "Noviembre"; break;
                case 12: return "Diciembre"; break;
                default: return null;
            }
        }        
        /// <summary>
        /// Joins the parts with no separators: RFC, employee number, both dates as eight-digit
        /// yyyyMMdd, the UUID with its hyphens removed, then the payroll type with its spaces
        /// removed. For example, type "O " becomes "O" at the end of the key.
        /// </summary>
        private string CrearClaveNomina(string RFC, string NumEmpleado, DateTime FechaInicial, DateTime FechaFin, string TipoNomina, string UUID)
        {
            try
            {
                // A null or empty type adds nothing to the key; RFC and NumEmpleado may be null
                // too, since String.Format writes null as empty text.
                if (!string.IsNullOrEmpty(TipoNomina))
                { TipoNomina = TipoNomina.ToString().Replace(" ", ""); }
                else { TipoNomina = string.Empty; }
                // UUID must not be null: Replace on null throws, and the catch below passes on
                // only the message.
                return String.Format("{0}{1}{2}{3}{4}{5}", RFC, NumEmpleado, FechaInicial.ToString("yyyyMMdd"), FechaFin.ToString("yyyyMMdd"), UUID.Replace("-", String.Empty), TipoNomina);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }        
        #region Addendas
        /// <summary>
        /// Adds at most one row to AddendaNumOrden per call, and only when the XML holds a numOrden
        /// element with non-blank text. The data DataSet must already contain the AddendaNumOrden
        /// and gMaestra tables, and gMaestra must have a row for this comprobante.
        /// </summary>
        private void CargarAddenda(DataSet data, string XmlContent)
        {
            string NumOrden = "";
            XmlDocument Comprobante = new XmlDocument();
            try
            {
                // Parse errors are swallowed; a document that fails to load has no
                // DocumentElement, so the check below makes the method do nothing.
                Comprobante.LoadXml(XmlContent);
            }
            catch (Exception) { }

            if (Comprobante != null && Comprobante.DocumentElement != null)
            {
                // Matches only elements named exactly numOrden, with no prefix, anywhere in the
                // document; the first one with non-blank text is kept.
                foreach (XmlNode numorden in Comprobante.GetElementsByTagName("numOrden"))
                {
                    NumOrden = numorden.InnerText;
                    if (!string.IsNullOrWhiteSpace(NumOrden)) { break; }

                }
                if (!string.IsNullOrWhiteSpace(NumOrden))
                {
                    // Keys come from the current row count, so with 3 rows already present the new
                    // row gets CVE_ENC and NUM_DOC of 4.
                    int orden = data.Tables["AddendaNumOrden"].Rows.Count;
                    int i = data.Tables["gMaestra"].Rows.Count;
                    DataRow fila = data.Tables["AddendaNumOrden"].NewRow();
                    fila["CVE_ENC"] = orden + 1;
                    fila["CVE_BLOQ"] = DBNull.Value;
                    fila["NUM_DOC"] = orden + 1;
                    fila["FHA_ALTA"] = DateTime.Now;
                    fila["FHA_CAMBIO"] = DBNull.Value;
                    fila["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                    fila["ULTIMOUSR"] = DBNull.Value;
                    fila["ACTUALIZADO"] = DBNull.Value;
                    fila["NUMDOCPADRE"] = 0;
                    fila["BLQPADRE"] = 0;
                    fila["CONT_ENC"] = 1;
                    fila["numOrden"] = NumOrden;
                    // The UUID is taken from the last gMaestra row; with an empty gMaestra the
                    // index is -1 and the lookup throws.
                    fila["UUID"] = data.Tables["gMaestra"].Rows[i - 1]["UUID"].ToString();

                    // The row is added to the table that created it, AddendaNumOrden, only after
                    // every column is set.
                    fila.Table.Rows.Add(fila);
                }
            }
        }
        #endregion Addendas

        #region Registro de Estados de Cuenta de Combustible
        /// <summary>
        /// Adds one EstadoDeCuentaCombustible row per fuel account statement element found in the
        /// XML. Here LoadXml runs outside the try, so malformed XML throws straight to the caller
        /// instead of being swallowed as in CargarAddenda.
        /// </summary>
        private void CargarEstadoDeCuentaCombustible(DataSet data, string XmlContent)
        {
            XmlDocument Comprobante = new XmlDocument();
            Comprobante.LoadXml(XmlContent);
            try
            {
                XmlNodeList nodoEstadoCuentaCombustible;
                // Elements with the ecc12 prefix are preferred; ecc11 elements are read only when
                // no ecc12 element exists, so a document never yields rows from both.
                nodoEstadoCuentaCombustible = Comprobante.GetElementsByTagName("ecc12:EstadoDeCuentaCombustible");
                if (nodoEstadoCuentaCombustible.Count == 0)
                {
                    nodoEstadoCuentaCombustible = Comprobante.GetElementsByTagName("ecc11:EstadoDeCuentaCombustible");
                }
                foreach (XmlNode nodoEstadoCuentaCombustibleHijo in nodoEstadoCuentaCombustible)
                {
                    // The count is read again for each element, after the previous row was added,
                    // so a table with 5 rows gives keys 6 and then 7 for two statements in one
                    // document.
                    int CVE_EncEstadoDeCuentaCombustible = data.Tables["EstadoDeCuentaCombustible"].Rows.Count;
                    DataRow fila = data.Tables["EstadoDeCuentaCombustible"].NewRow();
                    fila["CVE_ENC"] = CVE_EncEstadoDeCuentaCombustible + 1;
                    fila["CVE_BLOQ"] = DBNull.Value;
                    fila["NUM_DOC"] = CVE_EncEstadoDeCuentaCombustible + 1;
                    fila["FHA_ALTA"] = DateTime.Now;
                    fila["FHA_CAMBIO"] = DBNull.Value;
                    fila["USUARIO"] = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                    fila["ULTIMOUSR"] = DBNull.Value;
                    fila["ACTUALIZADO"] = DBNull.Value;
                    fila["NUMDOCPADRE"] = 0;
                    fila["BLQPADRE"] = 0;
                    fila["CONT_ENC"] = 1;
                    foreach (XmlAttribute atributo in nodoEstadoCuentaCombustibleHijo.Attributes)
                    {
                        // Attribute names are compared lowercased, so "SubTotal" and "subtotal"
                        // both fill the SubTotal column; other attributes are ignored.
                        switch (atributo.Name.ToLower())
                        {
                            case "tipooperacion":
                                fila["TipoOperacion"] = atributo.Value;
                                break;
                            case "numerodecuenta":
                                fila["NumeroDeCuenta"] = atributo.Value;
                                break;
                            case "subtotal":
                                fila["SubTotal"] = Convert.ToDouble(atributo.Value);
                                break;
                            case "total":
                                // The UUID is set only when a total attribute is present; a
                                // statement without one keeps the column's default. The last
                                // gMaestra row is used, as in CargarAddenda.
                                int ii = data.Tables["gMaestra"].Rows.Count;
                                fila["Total"] = Convert.ToDouble(atributo.Value);
                                fila["UUID"] = data.Tables["gMaestra"].Rows[ii - 1]["UUID"].ToString();
                                break;
                        }
                    }
                    // Every statement element produces a row, even one with no recognized
                    // attributes.
                    fila.Table.Rows.Add(fila);
                }
            }
            catch (Exception) { throw; }
        }        
        #endregion Registro de Estados de Cuenta de Combustible

        #endregion
    }
}
