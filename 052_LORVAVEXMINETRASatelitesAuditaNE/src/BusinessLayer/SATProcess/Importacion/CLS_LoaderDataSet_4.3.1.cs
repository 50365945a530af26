/*
 * Builds a NominaEntity from two sources: a DataSet whose tables follow the Nomina XML layout
 * (Nomina, Deducciones, Deduccion, Incapacidad, OtroPago and their nested tables), and the raw
 * XmlElements held in Comprobante.Complemento.Any. The DataSet pass fills header totals, dates,
 * deductions, disabilities and other payments. The XML pass then finds the nomina12:Nomina
 * element. It fills Emisor and Receptor by re-reading those elements into small throwaway
 * DataSets, and fills Percepciones by walking attributes directly. Both passes write to one entity
 * through the aliases Nomina and N, and any failure is rethrown as a plain Exception carrying the
 * original message and stack trace.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using CFDLib.Entities.Complementos.Nomina12;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3;
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Returns null when Ds is null, has no "Nomina" table, or that table has no rows;
        /// otherwise it returns the filled entity. Comprobante is read only after the DataSet pass,
        /// and its Complemento is dereferenced without a null check. It must therefore be non-null
        /// whenever a Nomina row exists, or the call fails through the catch below.
        /// </summary>
        public NominaEntity CreateNomina12Object3_3(DataSet Ds, Comprobante Comprobante)
        {
            // The whole body sits in one try. The first bad value anywhere (a non-numeric amount,
            // an unparsable date, a missing relation) abandons the entity, so no partial result
            // ever reaches the caller.
            try
            {
                // Allocated before the guard but returned only when the guard passes; the null
                // path below discards it.
                NominaEntity Nomina = new NominaEntity();
                // Only row 0 of the Nomina table is read for header fields; any further rows are
                // ignored.
                if (Ds != null && Ds.Tables.Contains("Nomina") && Ds.Tables["Nomina"].Rows.Count > 0)
                {
                    // N is a second reference to the same object, not a copy. Fields set through N
                    // and through Nomina land on one entity, so the two names are interchangeable
                    // below.
                    NominaEntity N = Nomina;
                    // Text columns are copied whenever the column exists; DBNull.ToString() yields
                    // an empty string, so a null cell becomes "" rather than null.
                    if (Ds.Tables["Nomina"].Columns.Contains("Version"))
                    {
                        N.Version = Ds.Tables["Nomina"].Rows[0]["Version"].ToString();
                    }
                    if (Ds.Tables["Nomina"].Columns.Contains("TipoNomina"))
                    {
                        N.TipoNomina = Ds.Tables["Nomina"].Rows[0]["TipoNomina"].ToString();
                    }
                    // Numeric columns are skipped when null, but a non-null value that is not a
                    // valid decimal makes Convert.ToDecimal throw and aborts the whole import. The
                    // totals are read with the invariant culture, as the XML writes them, so
                    // "1234.56" reads as 1234.56 under any culture.
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalPercepciones") && Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"] != DBNull.Value)
                    {
                        N.TotalPercepciones = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"].ToString(), System.Globalization.CultureInfo.InvariantCulture);
                    }
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalDeducciones") && Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"] != DBNull.Value)
                    {
                        N.TotalDeducciones = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"].ToString(), System.Globalization.CultureInfo.InvariantCulture);
                    }
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalOtrosPagos") && Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"] != DBNull.Value)
                    {
                        N.TotalOtrosPagos = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"].ToString(), System.Globalization.CultureInfo.InvariantCulture);
                    }
                    if (Ds.Tables["Nomina"].Columns.Contains("NumDiasPagados") && Ds.Tables["Nomina"].Rows[0]["NumDiasPagados"] != DBNull.Value)
                    {
                        // NumDiasPagados is parsed with the current culture rather than the
                        // invariant one, so "15.5" reads as 15.5 only where '.' is the decimal
                        // separator.
                        N.NumDiasPagados = Convert.ToDecimal(Ds.Tables["Nomina"].Rows[0]["NumDiasPagados"].ToString());
                    }
                    // The three dates have no DBNull check: a null cell becomes an empty string,
                    // DateTime.Parse throws FormatException, and the import ends. Parsing uses the
                    // current culture, though an ISO value such as "2017-01-15" parses regardless.
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaInicialPago"))
                    {
                        N.FechaInicialPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaInicialPago"].ToString());
                    }
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaFinalPago"))
                    {
                        N.FechaFinalPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaFinalPago"].ToString());
                    }
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaPago"))
                    {
                        N.FechaPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaPago"].ToString());
                    }
                    // A Deducciones table with at least one row triggers the deductions block;
                    // when it is absent or empty, N.Deducciones stays unset.
                    if (Ds.Tables.Contains("Deducciones") && Ds.Tables["Deducciones"].Rows.Count > 0)
                    {
                        // Its two totals come from row 0 of the Deducciones table, are skipped
                        // when null, and are parsed with the current culture.
                        N.Deducciones = new DeduccionesEntity();

                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalImpuestosRetenidos") && Ds.Tables["Deducciones"].Rows[0]["TotalImpuestosRetenidos"] != DBNull.Value)
                        {
                            N.Deducciones.TotalImpuestosRetenidos = Convert.ToDecimal(Ds.Tables["Deducciones"].Rows[0]["TotalImpuestosRetenidos"].ToString());
                        }
                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalOtrasDeducciones") && Ds.Tables["Deducciones"].Rows[0]["TotalOtrasDeducciones"] != DBNull.Value)
                        {
                            N.Deducciones.TotalOtrasDeducciones = Convert.ToDecimal(Ds.Tables["Deducciones"].Rows[0]["TotalOtrasDeducciones"].ToString());
                        }
                        // Every row of the Deduccion table is taken without following a relation
                        // to the Deducciones row, so the list holds all deductions in the DataSet
                        // in table order.
                        if (Ds.Tables.Contains("Deduccion") && Ds.Tables["Deduccion"].Rows.Count > 0)
                        {
                            N.Deducciones.Deducciones = new List<DeduccionEntity>();
                            foreach (DataRow row in Ds.Tables["Deduccion"].Rows)
                            {
                                DeduccionEntity deduccion = new DeduccionEntity();
                                if (Ds.Tables["Deduccion"].Columns.Contains("Clave"))
                                {
                                    deduccion.Clave = row["Clave"].ToString();
                                }
                                if (Ds.Tables["Deduccion"].Columns.Contains("Concepto"))
                                {
                                    deduccion.Concepto = row["Concepto"].ToString();
                                }
                                // Example: an Importe cell holding "150.00" becomes 150.00m where
                                // '.' is the decimal separator; a null cell leaves Importe at its
                                // default.
                                if (Ds.Tables["Deduccion"].Columns.Contains("Importe") && row["Importe"] != DBNull.Value)
                                {
                                    deduccion.Importe = Convert.ToDecimal(row["Importe"].ToString());
                                }
                                if (Ds.Tables["Deduccion"].Columns.Contains("TipoDeduccion"))
                                {
                                    deduccion.TipoDeduccion = row["TipoDeduccion"].ToString();
                                }
                                N.Deducciones.Deducciones.Add(deduccion);
                            }
                        }
                        else
                        {
                            // A Deducciones header without any Deduccion rows is treated as an
                            // invalid file. The exception passes through the outer catch and is
                            // rethrown, so the caller gets no entity at all.
                            throw new Exception("Este archivo no tiene nodo deduccion.");
                        }
                    }
                    // Both the Incapacidades wrapper table and the Incapacidad table must exist.
                    // As with deductions, all Incapacidad rows are collected without a parent
                    // relation, but an empty table here is not an error and simply leaves
                    // N.Incapacidades unset.
                    if (Ds.Tables.Contains("Incapacidades") && Ds.Tables.Contains("Incapacidad") &&
                      Ds.Tables["Incapacidad"].Rows.Count > 0)
                    {
                        // One IncapacidadEntity is added per row, so three Incapacidad rows give a
                        // list of three in table order.
                        N.Incapacidades = new List<IncapacidadEntity>();
                        foreach (DataRow row in Ds.Tables["Incapacidad"].Rows)
                        {
                            IncapacidadEntity incapacidad = new IncapacidadEntity();

                            if (Ds.Tables["Incapacidad"].Columns.Contains("ImporteMonetario") && row["ImporteMonetario"] != DBNull.Value)
                            {
                                incapacidad.ImporteMonetario = Convert.ToDecimal(row["ImporteMonetario"].ToString());
                            }
                            if (Ds.Tables["Incapacidad"].Columns.Contains("DiasIncapacidad") && row["DiasIncapacidad"] != DBNull.Value)
                            {
                                // DiasIncapacidad goes through Convert.ToInt32 on its text, so "3"
                                // gives 3 while "3.0" throws FormatException.
                                incapacidad.DiasIncapacidad = Convert.ToInt32(row["DiasIncapacidad"].ToString());
                            }
                            if (Ds.Tables["Incapacidad"].Columns.Contains("TipoIncapacidad"))
                            {
                                incapacidad.TipoIncapacidad = row["TipoIncapacidad"].ToString();
                            }
                            N.Incapacidades.Add(incapacidad);
                        }
                    }
                    // Same two-table guard for other payments. Each OtroPago row yields one
                    // OtroPagoEntity, which is added only after its nested subsidy and
                    // compensation data are attached.
                    if (Ds.Tables.Contains("OtrosPagos") && Ds.Tables.Contains("OtroPago") &&
                         Ds.Tables["OtroPago"].Rows.Count > 0)
                    {
                        N.OtrosPagos = new List<OtroPagoEntity>();
                        foreach (DataRow row in Ds.Tables["OtroPago"].Rows)
                        {
                            OtroPagoEntity otropago = new OtroPagoEntity();
                            if (Ds.Tables["OtroPago"].Columns.Contains("TipoOtroPago"))
                            {
                                otropago.TipoOtroPago = row["TipoOtroPago"].ToString();
                            }
                            if (Ds.Tables["OtroPago"].Columns.Contains("Clave"))
                            {
                                otropago.Clave = row["Clave"].ToString();
                            }
                            if (Ds.Tables["OtroPago"].Columns.Contains("Concepto"))
                            {
                                otropago.Concepto = row["Concepto"].ToString();
                            }
                            if (Ds.Tables["OtroPago"].Columns.Contains("Importe") && row["Importe"] != DBNull.Value)
                            {
                                otropago.Importe = Convert.ToDecimal(row["Importe"].ToString());
                            }
                            // Only the "SubsidioAlEmpleo" rows nested under this other-payment
                            // row are walked, and each new entity overwrites the previous one.
                            if (Ds.Tables.Contains("SubsidioAlEmpleo"))
                            {
                                // GetChildRows resolves the relation by this exact name and throws
                                // ArgumentException if the DataSet has no such relation. The table
                                // guard above assumes the relation exists whenever the table does.
                                foreach (DataRow item in row.GetChildRows("OtroPago_SubsidioAlEmpleo"))
                                {
                                    SubsidioAlEmpleoEntity Subsi = new SubsidioAlEmpleoEntity();
                                    if (Ds.Tables["SubsidioAlEmpleo"].Columns.Contains("SubsidioCausado") && item["SubsidioCausado"] != DBNull.Value)
                                    {
                                        Subsi.SubsidioCausado = Convert.ToDecimal(item["SubsidioCausado"].ToString());
                                    }
                                    otropago.SubsidioAlEmpleo = Subsi;
                                }
                            }
                            // The same applies to balance compensation: each payment gets only the
                            // "CompensacionSaldosAFavor" rows nested under it.
                            if (Ds.Tables.Contains("CompensacionSaldosAFavor"))
                            {
                                foreach (DataRow item in row.GetChildRows("OtroPago_CompensacionSaldosAFavor"))
                                {
                                    CompensacionSaldosAFavorEntity Compensa = new CompensacionSaldosAFavorEntity();
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("SaldoAFavor") && item["SaldoAFavor"] != DBNull.Value)
                                    {
                                        Compensa.SaldoAFavor = Convert.ToDecimal(item["SaldoAFavor"].ToString());
                                    }
                                    // Año has no DBNull check: when the column exists, every child
                                    // row must hold an integer text, because an empty cell makes
                                    // Convert.ToInt32 throw.
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("Año"))
                                    {
                                        Compensa.Año = Convert.ToInt32(item["Año"].ToString());
                                    }
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("RemanenteSalFav") && item["RemanenteSalFav"] != DBNull.Value)
                                    {
                                        Compensa.RemanenteSalFav = Convert.ToDecimal(item["RemanenteSalFav"].ToString());
                                    }
                                    // With two compensation rows under one payment, only the
                                    // second survives on otropago.
                                    otropago.CompensacionSaldosAFavor = Compensa;
                                }
                            }
                            // The payment is added even when it has no nested rows, leaving
                            // SubsidioAlEmpleo and CompensacionSaldosAFavor unset.
                            N.OtrosPagos.Add(otropago);
                        }
                    }
                    // The XML pass runs only inside the Nomina-row guard. If Any is null or empty,
                    // the entity is returned with DataSet data only.
                    if (Comprobante.Complemento.Any != null && Comprobante.Complemento.Any.Count > 0)
                    {
                        // Each entry is cast to XmlElement by the foreach. Matching is by
                        // qualified name, so a complement written with another prefix for the same
                        // namespace is not recognised.
                        foreach (XmlElement item in Comprobante.Complemento.Any)
                        {
                            // If several matching elements exist, each one reassigns Emisor,
                            // Receptor and Percepciones, so the last one wins.
                            if (item.Name == "nomina12:Nomina")
                            {
                                // GetElementsByTagName searches all descendants by qualified name,
                                // and only the first match, Item(0), is read.
                                if (item.GetElementsByTagName("nomina12:Emisor").Count > 0)
                                {
                                    Nomina.Emisor = new EmisorEntity();
                                    // The Emisor element's OuterXml is parsed as a standalone
                                    // fragment. Its attributes become columns, and nested elements
                                    // such as EntidadSNCF become tables of their own.
                                    XmlTextReader R = new XmlTextReader(item.GetElementsByTagName("nomina12:Emisor").Item(0).OuterXml, XmlNodeType.Element, null);
                                    DataSet eds = new DataSet();
                                    // The new DataSet has no schema, so ReadXml infers one from
                                    // the fragment.
                                    eds.ReadXml(R);
                                    DataTable dt = new DataTable();
                                    if (eds.Tables.Count > 0)
                                    {
                                        // Tables[0] is read as the Emisor table itself. With more
                                        // than one row, each row overwrites the previous values
                                        // and the last one remains. If ReadXml yields no tables,
                                        // Emisor stays an empty entity.
                                        dt = eds.Tables[0];
                                        foreach (DataRow row in dt.Rows)
                                        {
                                            if (dt.Columns.Contains("RfcPatronOrigen"))
                                            {
                                                Nomina.Emisor.RfcPatronOrigen = row["RfcPatronOrigen"].ToString();
                                            }
                                            if (dt.Columns.Contains("Curp"))
                                            {
                                                Nomina.Emisor.Curp = row["Curp"].ToString();
                                            }
                                            if (dt.Columns.Contains("RegistroPatronal"))
                                            {
                                                Nomina.Emisor.RegistroPatronal = row["RegistroPatronal"].ToString();
                                            }
                                        }
                                        if (eds.Tables.Contains("EntidadSNCF"))
                                        {
                                            // This placeholder is replaced by em5 for each row, so
                                            // with rows A and B, EntidadSNCF ends with B's values.
                                            // With an empty table the placeholder remains.
                                            N.Emisor.EntidadSNCF = new EntidadSNCFEntity();
                                            foreach (DataRow row5 in eds.Tables["EntidadSNCF"].Rows)
                                            {
                                                EntidadSNCFEntity em5 = new EntidadSNCFEntity();
                                                if (eds.Tables["EntidadSNCF"].Columns.Contains("OrigenRecurso"))
                                                {
                                                    em5.OrigenRecurso = row5["OrigenRecurso"].ToString();
                                                }
                                                if (eds.Tables["EntidadSNCF"].Columns.Contains("MontoRecursoPropio") && row5["MontoRecursoPropio"] != DBNull.Value)
                                                {
                                                    em5.MontoRecursoPropio = Convert.ToDecimal(row5["MontoRecursoPropio"].ToString());
                                                }
                                                N.Emisor.EntidadSNCF = em5;
                                            }
                                        }
                                    }
                                }
                                // Receptor follows the same fragment-to-DataSet path as Emisor:
                                // first match only, Tables[0] read as the element's own row, and
                                // the last row winning.
                                if (item.GetElementsByTagName("nomina12:Receptor").Count > 0)
                                {
                                    Nomina.Receptor = new ReceptorEntity();
                                    XmlTextReader R2 = new XmlTextReader(item.GetElementsByTagName("nomina12:Receptor").Item(0).OuterXml, XmlNodeType.Element, null);
                                    DataSet rds2 = new DataSet();
                                    rds2.ReadXml(R2);
                                    DataTable dt2 = new DataTable();
                                    if (rds2.Tables.Count > 0)
                                    {
                                        dt2 = rds2.Tables[0];
                                        foreach (DataRow row2 in dt2.Rows)
                                        {

                                            if (dt2.Columns.Contains("ClaveEntFed"))
                                            {
                                                Nomina.Receptor.ClaveEntFed = row2["ClaveEntFed"].ToString();
                                            }
                                            // Salary amounts use the current culture and are
                                            // skipped when null; text fields become "" for null
                                            // cells.
                                            if (dt2.Columns.Contains("SalarioDiarioIntegrado") && row2["SalarioDiarioIntegrado"] != DBNull.Value)
                                            {
                                                Nomina.Receptor.SalarioDiarioIntegrado = Convert.ToDecimal(row2["SalarioDiarioIntegrado"].ToString());
                                            }
                                            if (dt2.Columns.Contains("SalarioBaseCotApor") && row2["SalarioBaseCotApor"] != DBNull.Value)
                                            {
                                                Nomina.Receptor.SalarioBaseCotApor = Convert.ToDecimal(row2["SalarioBaseCotApor"].ToString());
                                            }
                                            if (dt2.Columns.Contains("Banco"))
                                            {
                                                Nomina.Receptor.Banco = row2["Banco"].ToString();
                                            }
                                            if (dt2.Columns.Contains("PeriodicidadPago"))
                                            {
                                                Nomina.Receptor.PeriodicidadPago = row2["PeriodicidadPago"].ToString();
                                            }
                                            if (dt2.Columns.Contains("RiesgoPuesto"))
                                            {
                                                Nomina.Receptor.RiesgoPuesto = row2["RiesgoPuesto"].ToString();
                                            }
                                            if (dt2.Columns.Contains("Puesto"))
                                            {
                                                Nomina.Receptor.Puesto = row2["Puesto"].ToString();
                                            }
                                            if (dt2.Columns.Contains("Departamento"))
                                            {
                                                Nomina.Receptor.Departamento = row2["Departamento"].ToString();
                                            }
                                            if (dt2.Columns.Contains("NumEmpleado"))
                                            {
                                                Nomina.Receptor.NumEmpleado = row2["NumEmpleado"].ToString();
                                            }
                                            if (dt2.Columns.Contains("TipoRegimen"))
                                            {
                                                Nomina.Receptor.TipoRegimen = row2["TipoRegimen"].ToString();
                                            }
                                            if (dt2.Columns.Contains("TipoJornada"))
                                            {
                                                Nomina.Receptor.TipoJornada = row2["TipoJornada"].ToString();
                                            }
                                            if (dt2.Columns.Contains("Sindicalizado"))
                                            {
                                                Nomina.Receptor.Sindicalizado = row2["Sindicalizado"].ToString();
                                            }

                                            if (dt2.Columns.Contains("TipoContrato"))
                                            {
                                                Nomina.Receptor.TipoContrato = row2["TipoContrato"].ToString();
                                            }
                                            if (dt2.Columns.Contains("Antigüedad"))
                                            {
                                                Nomina.Receptor.Antigüedad = row2["Antigüedad"].ToString();
                                            }
                                            if (dt2.Columns.Contains("FechaInicioRelLaboral"))
                                            {
                                                // FechaInicioRelLaboral has no DBNull check, so an
                                                // empty cell makes DateTime.Parse throw
                                                // FormatException.
                                                Nomina.Receptor.FechaInicioRelLaboral = DateTime.Parse(row2["FechaInicioRelLaboral"].ToString());
                                            }
                                            if (dt2.Columns.Contains("NumSeguridadSocial"))
                                            {
                                                Nomina.Receptor.NumSeguridadSocial = row2["NumSeguridadSocial"].ToString();
                                            }
                                            if (dt2.Columns.Contains("Curp"))
                                            {
                                                Nomina.Receptor.Curp = row2["Curp"].ToString();
                                            }
                                            if (dt2.Columns.Contains("CuentaBancaria"))
                                            {
                                                Nomina.Receptor.CuentaBancaria = row2["CuentaBancaria"].ToString();
                                            }
                                        }
                                        // Each SubContratacion row becomes one list entry, so two
                                        // subcontracting rows give a list of two. The list is
                                        // created only when the table exists.
                                        if (rds2.Tables.Contains("SubContratacion"))
                                        {
                                            N.Receptor.SubContrataciones = new List<SubContratacionEntity>();
                                            foreach (DataRow row3 in rds2.Tables["SubContratacion"].Rows)
                                            {
                                                SubContratacionEntity subcon = new SubContratacionEntity();
                                                if (rds2.Tables["SubContratacion"].Columns.Contains("RfcLabora"))
                                                {
                                                    subcon.RfcLabora = row3["RfcLabora"].ToString();
                                                }
                                                if (rds2.Tables["SubContratacion"].Columns.Contains("PorcentajeTiempo") && row3["PorcentajeTiempo"] != DBNull.Value)
                                                {
                                                    subcon.PorcentajeTiempo = Convert.ToDecimal(row3["PorcentajeTiempo"].ToString());
                                                }
                                                N.Receptor.SubContrataciones.Add(subcon);
                                            }
                                        }
                                    }
                                }
                                // Percepciones is read straight from XML attributes rather than
                                // through a DataSet; attribute names not listed in the switch
                                // cases are ignored.
                                if (item.GetElementsByTagName("nomina12:Percepciones").Count > 0)
                                {
                                    N.Percepciones = new PercepcionesEntity();
                                    foreach (XmlAttribute per in item.GetElementsByTagName("nomina12:Percepciones").Item(0).Attributes)
                                    {
                                        switch (per.Name)
                                        {
                                            case "TotalExento":
                                                // Convert.ToDecimal(string) uses the current
                                                // culture, so TotalExento="1000.50" gives 1000.50m
                                                // under a culture whose decimal separator is '.'.
                                                N.Percepciones.TotalExento = Convert.ToDecimal(per.Value);
                                                break;
                                            case "TotalGravado":
                                                N.Percepciones.TotalGravado = Convert.ToDecimal(per.Value);
                                                break;
                                            case "TotalSueldos":
                                                N.Percepciones.TotalSueldos = Convert.ToDecimal(per.Value);
                                                break;
                                        }
                                    }
                                    // The list is always created here, so a Percepciones element
                                    // with no Percepcion children yields an empty list rather than
                                    // null.
                                    N.Percepciones.Percepciones = new List<PercepcionEntity>();
                                    // The exact name "nomina12:Percepcion" does not match the
                                    // Percepciones container itself. All Percepcion descendants of
                                    // the Nomina element are taken in document order.
                                    foreach (XmlNode ip in item.GetElementsByTagName("nomina12:Percepcion"))
                                    {
                                        PercepcionEntity per = new PercepcionEntity();
                                        foreach (XmlAttribute ipa in ip.Attributes)
                                        {
                                            switch (ipa.Name)
                                            {
                                                case "Clave":
                                                    per.Clave = ipa.Value;
                                                    break;
                                                case "Concepto":
                                                    per.Concepto = ipa.Value;
                                                    break;
                                                case "ImporteExento":
                                                    per.ImporteExento = Convert.ToDecimal(ipa.Value);
                                                    break;
                                                case "ImporteGravado":
                                                    per.ImporteGravado = Convert.ToDecimal(ipa.Value);
                                                    break;
                                                case "TipoPercepcion":
                                                    per.TipoPercepcion = ipa.Value;
                                                    break;
                                            }
                                        }
                                        // Only direct children of this Percepcion are scanned for
                                        // HorasExtra, and every match adds one entry.
                                        // per.HorasExtra is assigned even when the list is empty.
                                        List<HorasExtraEntity> hora = new List<HorasExtraEntity>();
                                        foreach (XmlNode ith in ip.ChildNodes)
                                        {
                                            if (ith.Name.ToString() == "nomina12:HorasExtra")
                                            {
                                                HorasExtraEntity hator = new HorasExtraEntity();
                                                foreach (XmlAttribute ith2 in ith.Attributes)
                                                {
                                                    switch (ith2.Name)
                                                    {
                                                        case "TipoHoras":
                                                            hator.TipoHoras = ith2.Value;
                                                            break;
                                                        case "Dias":
                                                            // Dias and HorasExtra go through Convert.ToInt32, so
                                                            // "2" gives 2 and a fractional text throws
                                                            // FormatException.
                                                            hator.Dias = Convert.ToInt32(ith2.Value);
                                                            break;
                                                        case "HorasExtra":
                                                            hator.HorasExtra = Convert.ToInt32(ith2.Value);
                                                            break;
                                                        case "ImportePagado":
                                                            hator.ImportePagado = Convert.ToDecimal(ith2.Value);
                                                            break;
                                                    }
                                                }
                                                hora.Add(hator);
                                            }
                                        }
                                        per.HorasExtra = hora;
                                        // A second pass over the same children picks up
                                        // AccionesOTitulos. If several appear, the last assignment
                                        // to per.AccionesOTitulos wins.
                                        foreach (XmlNode ita in ip.ChildNodes)
                                        {
                                            if (ita.Name.ToString() == "nomina12:AccionesOTitulos")
                                            {
                                                AccionesOTitulosEntity acc = new AccionesOTitulosEntity();
                                                foreach (XmlAttribute acatit in ita.Attributes)
                                                {
                                                    switch (acatit.Name)
                                                    {
                                                        case "ValorMercado":
                                                            acc.ValorMercado = Convert.ToDecimal(acatit.Value);
                                                            break;
                                                        case "PrecioAlOtorgarse":
                                                            acc.PrecioAlOtorgarse = Convert.ToDecimal(acatit.Value);
                                                            break;
                                                    }
                                                }
                                                per.AccionesOTitulos = acc;
                                            }
                                        }
                                        N.Percepciones.Percepciones.Add(per);
                                    }
                                    // This lookup searches the whole Nomina element, and each
                                    // match replaces the previous entity, so with two
                                    // JubilacionPensionRetiro elements only the second is kept.
                                    // With none, the property stays unset.
                                    foreach (XmlNode ig in item.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                                    {
                                        JubilacionPensionRetiroEntity gi = new JubilacionPensionRetiroEntity();
                                        foreach (XmlAttribute ih in ig.Attributes)
                                        {
                                            switch (ih.Name)
                                            {
                                                case "TotalUnaExhibicion":
                                                    gi.TotalUnaExhibicion = Convert.ToDecimal(ih.Value);
                                                    break;
                                                case "TotalParcialidad":
                                                    gi.TotalParcialidad = Convert.ToDecimal(ih.Value);
                                                    break;
                                                case "MontoDiario":
                                                    gi.MontoDiario = Convert.ToDecimal(ih.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    gi.IngresoAcumulable = Convert.ToDecimal(ih.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    gi.IngresoNoAcumulable = Convert.ToDecimal(ih.Value);
                                                    break;
                                            }
                                        }
                                        N.Percepciones.JubilacionPensionRetiro = gi;
                                    }
                                    // The same last-match-wins rule applies to
                                    // SeparacionIndemnizacion. NumAñosServicio must be an integer
                                    // text such as "10", or Convert.ToInt32 throws.
                                    foreach (XmlNode are in item.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                                    {
                                        SeparacionIndemnizacionEntity kli = new SeparacionIndemnizacionEntity();
                                        foreach (XmlAttribute pens in are.Attributes)
                                        {
                                            switch (pens.Name)
                                            {
                                                case "NumAñosServicio":
                                                    kli.NumAñosServicio = Convert.ToInt32(pens.Value);
                                                    break;
                                                case "TotalPagado":
                                                    kli.TotalPagado = Convert.ToDecimal(pens.Value);
                                                    break;
                                                case "UltimoSueldoMensOrd":
                                                    kli.UltimoSueldoMensOrd = Convert.ToDecimal(pens.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    kli.IngresoAcumulable = Convert.ToDecimal(pens.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    kli.IngresoNoAcumulable = Convert.ToDecimal(pens.Value);
                                                    break;
                                            }
                                        }
                                        N.Percepciones.SeparacionIndemnizacion = kli;
                                    }
                                }
                            }
                        }
                    }
                    // Returned whether or not the XML pass found a nomina12:Nomina element.
                    return Nomina;
                }
                // Reached only when the Nomina guard fails.
                return null;
            }
            catch (Exception ex)
            {
                // The new exception keeps the original message and stack trace only as text, not
                // the original exception type or an InnerException. Callers can therefore only
                // catch it as System.Exception.
                throw new Exception(ex.Message + "\n" + ex.StackTrace);
            }
        }
    }
}
