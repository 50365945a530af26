/*
 * Turns an imported XML document into a NominaEntity by combining two readings of it.
 * CreateNomina12Object3_3 takes the header totals, dates, deductions, incapacities and other
 * payments from a DataSet that ReadXml has already filled. It then walks the XmlElement list in
 * Comprobante.Complemento.Any to read the Emisor, Receptor and Percepciones sections of the
 * nomina12:Nomina element. CreateNomina12Object loads a file path into such a DataSet and hands it
 * to a DataSet overload of the same name, and GetChildRows is the helper that finds the rows
 * nested under one DataSet row. Failures at any step are rethrown as a plain Exception carrying
 * the message and stack trace text.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.Xml;
    using CFDLib.Entities.Complementos.Nomina12;
    using CFDlibSerializer.Entities.Cfd33;


    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Returns null when the DataSet is null or its "Nomina" table is missing or empty;
        /// otherwise it returns a filled entity. The DataSet is read as DataSet.ReadXml lays it
        /// out: each element kind becomes a table named after its local name, and attributes become
        /// columns. Each optional part is read only when its table or column exists, so absent
        /// parts stay at their defaults or null.
        /// </summary>
        public NominaEntity CreateNomina12Object3_3(DataSet Ds, Comprobante Comprobante)
        {
            try
            {

                // Created before the checks but returned only when the Nomina table has rows.
                // NominaEnt below is a second name for this same instance, so writes through
                // either name land on one object.
                NominaEntity Nomina = new NominaEntity();
                if (
                    Ds != null
                    && Ds.Tables.Contains("Nomina")
                    && Ds.Tables["Nomina"].Rows.Count > 0
                    )
                {
                    NominaEntity NominaEnt = Nomina;

                    // Only the first Nomina row is read, and any further rows are ignored. Each
                    // column test covers documents that omit an optional attribute, since indexing
                    // a missing column would throw.
                    if (Ds.Tables["Nomina"].Columns.Contains("Version"))
                        NominaEnt.Version = Ds.Tables["Nomina"].Rows[0]["Version"].ToString();
                    if (Ds.Tables["Nomina"].Columns.Contains("TipoNomina"))
                        NominaEnt.TipoNomina = Ds.Tables["Nomina"].Rows[0]["TipoNomina"].ToString();
                    // A DBNull total becomes zero, but a non-null value that is not a valid number
                    // throws. The totals are parsed with the invariant culture, as the XML writes
                    // them, so "1500.50" reads the same under any culture.
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalPercepciones"))
                        NominaEnt.TotalPercepciones = Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"] != DBNull.Value
                            ? decimal.Parse(Ds.Tables["Nomina"].Rows[0]["TotalPercepciones"].ToString(), CultureInfo.InvariantCulture)
                            : decimal.Zero;
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalDeducciones"))
                        NominaEnt.TotalDeducciones = Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"] != DBNull.Value
                            ? decimal.Parse(Ds.Tables["Nomina"].Rows[0]["TotalDeducciones"].ToString(), CultureInfo.InvariantCulture)
                            : decimal.Zero;
                    if (Ds.Tables["Nomina"].Columns.Contains("TotalOtrosPagos"))
                        NominaEnt.TotalOtrosPagos = Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"] != DBNull.Value
                            ? decimal.Parse(Ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"].ToString(), CultureInfo.InvariantCulture)
                            : decimal.Zero;
                    // Unlike the totals, these values are parsed with the thread's current culture
                    // and have no DBNull branch. A DBNull converts to an empty string, and parsing
                    // that throws. "15.000" gives 15 where the period is the decimal separator,
                    // but 15000 where it groups thousands.
                    if (Ds.Tables["Nomina"].Columns.Contains("NumDiasPagados"))
                        NominaEnt.NumDiasPagados = decimal.Parse(Ds.Tables["Nomina"].Rows[0]["NumDiasPagados"].ToString());
                    // DateTime.Parse also follows the current culture. A yyyy-MM-dd value parses
                    // the same everywhere, and an empty cell throws.
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaInicialPago"))
                        NominaEnt.FechaInicialPago =
                            DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaInicialPago"].ToString());
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaFinalPago"))
                        NominaEnt.FechaFinalPago =
                            DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaFinalPago"].ToString());
                    if (Ds.Tables["Nomina"].Columns.Contains("FechaPago"))
                        NominaEnt.FechaPago = DateTime.Parse(Ds.Tables["Nomina"].Rows[0]["FechaPago"].ToString());

                    // The Deducciones section is entered only when its table has rows. Its two
                    // totals come from the first row and are parsed with the current culture, so
                    // an empty cell throws.
                    if (Ds.Tables.Contains("Deducciones") && Ds.Tables["Deducciones"].Rows.Count > 0)
                    {
                        NominaEnt.Deducciones = new DeduccionesEntity();
                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalImpuestosRetenidos"))
                            NominaEnt.Deducciones.TotalImpuestosRetenidos = decimal.Parse(Ds.Tables["Deducciones"].Rows[0]["TotalImpuestosRetenidos"].ToString());
                        if (Ds.Tables["Deducciones"].Columns.Contains("TotalOtrasDeducciones"))
                            NominaEnt.Deducciones.TotalOtrasDeducciones = decimal.Parse(Ds.Tables["Deducciones"].Rows[0]["TotalOtrasDeducciones"].ToString());

                        // Every row of the Deduccion table becomes a DeduccionEntity. Rows are not
                        // matched to a parent Deducciones row, so all deductions in the DataSet
                        // land in this one list, in table order.
                        if (Ds.Tables.Contains("Deduccion") && Ds.Tables["Deduccion"].Rows.Count > 0)
                        {
                            NominaEnt.Deducciones.Deducciones = new List<DeduccionEntity>();

                            foreach (DataRow row in Ds.Tables["Deduccion"].Rows)
                            {
                                DeduccionEntity deduccionEntity = new DeduccionEntity();
                                if (Ds.Tables["Deduccion"].Columns.Contains("Clave"))
                                    deduccionEntity.Clave = row["Clave"].ToString();
                                if (Ds.Tables["Deduccion"].Columns.Contains("Concepto"))
                                    deduccionEntity.Concepto = row["Concepto"].ToString();
                                if (Ds.Tables["Deduccion"].Columns.Contains("Importe"))
                                    deduccionEntity.Importe = decimal.Parse(row["Importe"].ToString());
                                if (Ds.Tables["Deduccion"].Columns.Contains("TipoDeduccion"))
                                    deduccionEntity.TipoDeduccion = row["TipoDeduccion"].ToString();

                                NominaEnt.Deducciones.Deducciones.Add(deduccionEntity);
                            }
                        }
                        else
                        {
                            // Reached when a Deducciones table has rows but there are no Deduccion
                            // rows. The message then goes through the catch at the end, which
                            // rewraps it with the stack trace appended.
                            throw new Exception("Este archivo no tiene nodo deduccion.");
                        }
                    }

                    // Both the container table and the item table must exist, and the item table
                    // must have rows. Otherwise Incapacidades stays unset rather than becoming an
                    // empty list.
                    if (Ds.Tables.Contains("Incapacidades") && Ds.Tables.Contains("Incapacidad") && Ds.Tables["Incapacidad"].Rows.Count > 0)
                    {
                        NominaEnt.Incapacidades = new List<IncapacidadEntity>();

                        foreach (DataRow row in Ds.Tables["Incapacidad"].Rows)
                        {                                    
                            IncapacidadEntity incapacidadEntity = new IncapacidadEntity();
                            
                            if (Ds.Tables["Incapacidad"].Columns.Contains("ImporteMonetario"))
                                incapacidadEntity.ImporteMonetario = decimal.Parse(row["ImporteMonetario"].ToString());
                            // The day count is parsed as a decimal and then cast, which truncates
                            // toward zero. "3" gives 3, " 2.0 " gives 2 after Trim, and "2.9"
                            // gives 2.
                            if (Ds.Tables["Incapacidad"].Columns.Contains("DiasIncapacidad"))
                                incapacidadEntity.DiasIncapacidad =
                                    (int)decimal.Parse(row["DiasIncapacidad"].ToString().Trim());
                            if (Ds.Tables["Incapacidad"].Columns.Contains("TipoIncapacidad"))
                                incapacidadEntity.TipoIncapacidad = row["TipoIncapacidad"].ToString();
                            
                            NominaEnt.Incapacidades.Add(incapacidadEntity);
                        }
                    }

                    // Same gate as for incapacities: the OtrosPagos and OtroPago tables must both
                    // exist, and OtroPago must have rows.
                    if (Ds.Tables.Contains("OtrosPagos") && Ds.Tables.Contains("OtroPago") && Ds.Tables["OtroPago"].Rows.Count > 0)
                    {
                        NominaEnt.OtrosPagos = new List<OtroPagoEntity>();

                        foreach (DataRow row in Ds.Tables["OtroPago"].Rows)
                        {
                            OtroPagoEntity otroPagoEntity = new OtroPagoEntity();

                            if (Ds.Tables["OtroPago"].Columns.Contains("TipoOtroPago"))
                                otroPagoEntity.TipoOtroPago = row["TipoOtroPago"].ToString();
                            if (Ds.Tables["OtroPago"].Columns.Contains("Clave"))
                                otroPagoEntity.Clave = row["Clave"].ToString();
                            if (Ds.Tables["OtroPago"].Columns.Contains("Concepto"))
                                otroPagoEntity.Concepto = row["Concepto"].ToString();
                            if (Ds.Tables["OtroPago"].Columns.Contains("Importe"))
                                otroPagoEntity.Importe = decimal.Parse(row["Importe"].ToString());
                            // Only the "SubsidioAlEmpleo" rows nested under this other-payment
                            // row are scanned, and each subsidy row overwrites the previous one.
                            if (Ds.Tables.Contains("SubsidioAlEmpleo"))
                            {
                                foreach (DataRow subsidioRow in GetChildRows(row, "SubsidioAlEmpleo"))
                                {
                                    SubsidioAlEmpleoEntity subsidioAlEmpleo = new SubsidioAlEmpleoEntity();
                                    if (Ds.Tables["SubsidioAlEmpleo"].Columns.Contains("SubsidioCausado"))
                                        subsidioAlEmpleo.SubsidioCausado = decimal.Parse(subsidioRow["SubsidioCausado"].ToString());

                                    otroPagoEntity.SubsidioAlEmpleo = subsidioAlEmpleo;
                                }
                            }

                            // Balance compensation follows the same pattern: the last
                            // "CompensacionSaldosAFavor" row nested under this other payment is
                            // assigned to it. The year is parsed with int.Parse, so a decimal or
                            // empty value throws.
                            if (Ds.Tables.Contains("CompensacionSaldosAFavor"))
                            {
                                foreach (DataRow compensacionRow in GetChildRows(row, "CompensacionSaldosAFavor"))
                                {
                                    CompensacionSaldosAFavorEntity compensacionSaldosAFavor = new CompensacionSaldosAFavorEntity();
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("SaldoAFavor"))
                                        compensacionSaldosAFavor.SaldoAFavor = decimal.Parse(compensacionRow["SaldoAFavor"].ToString());
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("Año"))
                                        compensacionSaldosAFavor.Año = int.Parse(compensacionRow["Año"].ToString());
                                    if (Ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("RemanenteSalFav"))
                                        compensacionSaldosAFavor.RemanenteSalFav = decimal.Parse(compensacionRow["RemanenteSalFav"].ToString());

                                    otroPagoEntity.CompensacionSaldosAFavor = compensacionSaldosAFavor;
                                }
                            }

                            // Each payment is added only after its nested subsidy and compensation
                            // have been attached, so the list holds finished entities in OtroPago
                            // table order.
                            NominaEnt.OtrosPagos.Add(otroPagoEntity);
                        }
                    }

                    // Second source: the XML elements of the complement. A null Comprobante or
                    // Complemento throws here and surfaces through the final catch. Only elements
                    // whose qualified name is exactly "nomina12:Nomina" are read, so the match
                    // depends on that prefix text. A later such element replaces any section it
                    // also contains.
                    if (Comprobante.Complemento.Any != null && Comprobante.Complemento.Any.Count > 0)
                    {
                        foreach (XmlElement element in Comprobante.Complemento.Any)
                        {
                            if (element.Name == "nomina12:Nomina")
                            {
                                // GetElementsByTagName searches all descendants by qualified name,
                                // and only the first Emisor found is used.
                                if (element.GetElementsByTagName("nomina12:Emisor").Count > 0)
                                {
                                    Nomina.Emisor = new EmisorEntity();

                                    XmlNode emisorNode = element.GetElementsByTagName("nomina12:Emisor").Item(0);
                                    // The Emisor element is reparsed on its own. Its OuterXml is
                                    // read as an element fragment into a fresh DataSet, so the
                                    // inferred schema covers only this subtree. The code takes
                                    // Tables[0] as the Emisor table, with attributes as columns,
                                    // and looks up nested EntidadSNCF elements as a separate
                                    // table.
                                    XmlTextReader Emitctextr = new XmlTextReader(emisorNode.OuterXml, XmlNodeType.Element, null);
                                    DataSet EmisodDs = new DataSet();

                                    EmisodDs.ReadXml(Emitctextr);

                                    DataTable EmisorTabla = new DataTable();

                                    if (EmisodDs.Tables.Count > 0)
                                    {
                                        EmisorTabla = EmisodDs.Tables[0];

                                        // If there are several rows, the last row's values win. A
                                        // column absent from the inferred schema leaves its
                                        // property unset.
                                        foreach (DataRow row in EmisorTabla.Rows)
                                        {
                                            if (EmisorTabla.Columns.Contains("RfcPatronOrigen"))
                                                Nomina.Emisor.RfcPatronOrigen = row["RfcPatronOrigen"].ToString();
                                            if (EmisorTabla.Columns.Contains("Curp"))
                                                Nomina.Emisor.Curp = row["Curp"].ToString();
                                            if (EmisorTabla.Columns.Contains("RegistroPatronal"))
                                                Nomina.Emisor.RegistroPatronal = row["RegistroPatronal"].ToString();

                                        }

                                        if (EmisodDs.Tables.Contains("EntidadSNCF"))
                                        {
                                            // This placeholder is replaced by each row in turn.
                                            // The entity therefore ends up holding the last
                                            // EntidadSNCF row, or stays empty when the table has
                                            // no rows.
                                            Nomina.Emisor.EntidadSNCF = new EntidadSNCFEntity();

                                            foreach (DataRow row in EmisodDs.Tables["EntidadSNCF"].Rows)
                                            {
                                                EntidadSNCFEntity entidadSNCF = new EntidadSNCFEntity();
                                                if (EmisodDs.Tables["EntidadSNCF"].Columns.Contains("OrigenRecurso"))
                                                    entidadSNCF.OrigenRecurso = row["OrigenRecurso"].ToString();
                                                if (EmisodDs.Tables["EntidadSNCF"].Columns.Contains("MontoRecursoPropio"))
                                                    entidadSNCF.MontoRecursoPropio = decimal.Parse(row["MontoRecursoPropio"].ToString());

                                                Nomina.Emisor.EntidadSNCF = entidadSNCF;
                                            }


                                        }
                                    }
                                }

                                if (element.GetElementsByTagName("nomina12:Receptor").Count > 0)
                                {
                                    Nomina.Receptor = new ReceptorEntity();

                                    XmlNode receptorNode = element.GetElementsByTagName("nomina12:Receptor").Item(0);
                                    // Same fragment reparse as for the Emisor, giving the Receptor
                                    // its own DataSet and inferred tables.
                                    XmlTextReader Receptortr = new XmlTextReader(receptorNode.OuterXml, XmlNodeType.Element, null);
                                    DataSet receptorDs = new DataSet();

                                    receptorDs.ReadXml(Receptortr);

                                    DataTable ReceptorTabla = new DataTable();

                                    if (receptorDs.Tables.Count > 0)
                                    {
                                        ReceptorTabla = receptorDs.Tables[0];

                                        foreach (DataRow row in ReceptorTabla.Rows)
                                        {
                                            if (ReceptorTabla.Columns.Contains("ClaveEntFed"))
                                                Nomina.Receptor.ClaveEntFed = row["ClaveEntFed"].ToString();
                                            // The salary values and the start date go through
                                            // decimal.Parse and DateTime.Parse with the current
                                            // culture, so an empty cell throws. The other receptor
                                            // fields are copied as text, including Antigüedad,
                                            // which is never parsed.
                                            if (ReceptorTabla.Columns.Contains("SalarioDiarioIntegrado"))
                                                Nomina.Receptor.SalarioDiarioIntegrado = decimal.Parse(row["SalarioDiarioIntegrado"].ToString());
                                            if (ReceptorTabla.Columns.Contains("SalarioBaseCotApor"))
                                                Nomina.Receptor.SalarioBaseCotApor = decimal.Parse(row["SalarioBaseCotApor"].ToString());
                                            if (ReceptorTabla.Columns.Contains("Banco"))
                                                Nomina.Receptor.Banco = row["Banco"].ToString();
                                            if (ReceptorTabla.Columns.Contains("PeriodicidadPago"))
                                                Nomina.Receptor.PeriodicidadPago = row["PeriodicidadPago"].ToString();
                                            if (ReceptorTabla.Columns.Contains("RiesgoPuesto"))
                                                Nomina.Receptor.RiesgoPuesto = row["RiesgoPuesto"].ToString();
                                            if (ReceptorTabla.Columns.Contains("Puesto"))
                                                Nomina.Receptor.Puesto = row["Puesto"].ToString();
                                            if (ReceptorTabla.Columns.Contains("Departamento"))
                                                Nomina.Receptor.Departamento = row["Departamento"].ToString();
                                            if (ReceptorTabla.Columns.Contains("NumEmpleado"))
                                                Nomina.Receptor.NumEmpleado = row["NumEmpleado"].ToString();
                                            if (ReceptorTabla.Columns.Contains("TipoRegimen"))
                                                Nomina.Receptor.TipoRegimen = row["TipoRegimen"].ToString();
                                            if (ReceptorTabla.Columns.Contains("TipoJornada"))
                                                Nomina.Receptor.TipoJornada = row["TipoJornada"].ToString();
                                            if (ReceptorTabla.Columns.Contains("Sindicalizado"))
                                                Nomina.Receptor.Sindicalizado = row["Sindicalizado"].ToString();
                                            if (ReceptorTabla.Columns.Contains("TipoContrato"))
                                                Nomina.Receptor.TipoContrato = row["TipoContrato"].ToString();
                                            if (ReceptorTabla.Columns.Contains("Antigüedad"))
                                                Nomina.Receptor.Antigüedad = row["Antigüedad"].ToString();
                                            if (ReceptorTabla.Columns.Contains("FechaInicioRelLaboral"))
                                                Nomina.Receptor.FechaInicioRelLaboral = DateTime.Parse(row["FechaInicioRelLaboral"].ToString());
                                            if (ReceptorTabla.Columns.Contains("NumSeguridadSocial"))
                                                Nomina.Receptor.NumSeguridadSocial = row["NumSeguridadSocial"].ToString();
                                            if (ReceptorTabla.Columns.Contains("Curp"))
                                                Nomina.Receptor.Curp = row["Curp"].ToString();
                                            if (ReceptorTabla.Columns.Contains("CuentaBancaria"))
                                                Nomina.Receptor.CuentaBancaria = row["CuentaBancaria"].ToString();
                                        }

                                        // Unlike EntidadSNCF, every SubContratacion row is kept,
                                        // appended to a new list in table order.
                                        if (receptorDs.Tables.Contains("SubContratacion"))
                                        {
                                            Nomina.Receptor.SubContrataciones = new List<SubContratacionEntity>();

                                            foreach (DataRow row in receptorDs.Tables["SubContratacion"].Rows)
                                            {
                                                SubContratacionEntity subContratacion = new SubContratacionEntity();
                                                if (receptorDs.Tables["SubContratacion"].Columns.Contains("RfcLabora"))
                                                    subContratacion.RfcLabora = row["RfcLabora"].ToString();
                                                if (receptorDs.Tables["SubContratacion"].Columns.Contains("PorcentajeTiempo"))
                                                    subContratacion.PorcentajeTiempo = decimal.Parse(row["PorcentajeTiempo"].ToString());

                                                Nomina.Receptor.SubContrataciones.Add(subContratacion);
                                            }
                                        }
                                    }
                                }

                                // Percepciones is read straight from the DOM rather than through a
                                // DataSet. Only the first Percepciones element supplies the three
                                // totals, and attributes not named in the switch are ignored. Each
                                // value goes through Convert.ToDecimal, which uses the current
                                // culture and throws on text that is not a number.
                                if (element.GetElementsByTagName("nomina12:Percepciones").Count > 0)
                                {
                                    Nomina.Percepciones = new PercepcionesEntity();

                                    XmlNode percepcionesNode = element.GetElementsByTagName("nomina12:Percepciones").Item(0);
                                    foreach (XmlAttribute atributo in percepcionesNode.Attributes)
                                    {
                                        switch (atributo.Name)
                                        {
                                            case "TotalExento":
                                                Nomina.Percepciones.TotalExento = Convert.ToDecimal(atributo.Value);
                                                break;
                                            case "TotalGravado":
                                                Nomina.Percepciones.TotalGravado = Convert.ToDecimal(atributo.Value);
                                                break;
                                            case "TotalSueldos":
                                                Nomina.Percepciones.TotalSueldos = Convert.ToDecimal(atributo.Value);
                                                break;


                                        }
                                    }

                                    // The list is created even when no Percepcion elements follow,
                                    // so a section without items yields an empty list rather than
                                    // null.
                                    Nomina.Percepciones.Percepciones = new List<PercepcionEntity>();

                                    // The search runs over the whole Nomina element, not just the
                                    // Percepciones node, so every nomina12:Percepcion descendant
                                    // is collected in document order.
                                    foreach (XmlNode percepcionNode in element.GetElementsByTagName("nomina12:Percepcion"))
                                    {
                                        PercepcionEntity percepcion = new PercepcionEntity();
                                        foreach (XmlAttribute atributo in percepcionNode.Attributes)
                                        {
                                            switch (atributo.Name)
                                            {
                                                case "Clave":
                                                    percepcion.Clave = atributo.Value;
                                                    break;
                                                case "Concepto":
                                                    percepcion.Concepto = atributo.Value;
                                                    break;
                                                case "ImporteExento":
                                                    percepcion.ImporteExento = Convert.ToDecimal(atributo.Value);
                                                    break;
                                                case "ImporteGravado":
                                                    percepcion.ImporteGravado = Convert.ToDecimal(atributo.Value);
                                                    break;
                                                case "TipoPercepcion":
                                                    percepcion.TipoPercepcion = atributo.Value;
                                                    break;

                                            }
                                        }

                                        // HorasExtra is always assigned, and it is an empty list
                                        // when a percepción has no HorasExtra children. Only
                                        // direct children are scanned, matched by their qualified
                                        // name.
                                        List<HorasExtraEntity> horasExtra = new List<HorasExtraEntity>();

                                        foreach (XmlNode childNode in percepcionNode.ChildNodes)
                                        {
                                            if (childNode.Name.ToString() == "nomina12:HorasExtra")
                                            {
                                                HorasExtraEntity horaExtra = new HorasExtraEntity();
                                                foreach (XmlAttribute atributo in childNode.Attributes)
                                                {
                                                    switch (atributo.Name)
                                                    {
                                                        case "TipoHoras":
                                                            horaExtra.TipoHoras = atributo.Value;
                                                            break;
                                                        case "Dias":
                                                            // Dias and HorasExtra go through Convert.ToInt32, so
                                                            // a value with decimals such as "2.5" throws rather
                                                            // than rounding.
                                                            horaExtra.Dias = Convert.ToInt32(atributo.Value);
                                                            break;
                                                        case "HorasExtra":
                                                            horaExtra.HorasExtra = Convert.ToInt32(atributo.Value);
                                                            break;
                                                        case "ImportePagado":
                                                            horaExtra.ImportePagado = Convert.ToDecimal(atributo.Value);
                                                            break;
                                                    }
                                                }
                                                horasExtra.Add(horaExtra);
                                            }
                                        }
                                        percepcion.HorasExtra = horasExtra;

                                        // A second pass over the same children picks out
                                        // AccionesOTitulos. If several exist the last one is kept,
                                        // and with none the property is left unset.
                                        foreach (XmlNode childNode in percepcionNode.ChildNodes)
                                        {
                                            if (childNode.Name.ToString() == "nomina12:AccionesOTitulos")
                                            {
                                                AccionesOTitulosEntity accionesOTitulos = new AccionesOTitulosEntity();
                                                foreach (XmlAttribute atributo in childNode.Attributes)
                                                {
                                                    switch (atributo.Name)
                                                    {
                                                        case "ValorMercado":
                                                            accionesOTitulos.ValorMercado = Convert.ToDecimal(atributo.Value);
                                                            break;
                                                        case "PrecioAlOtorgarse":
                                                            accionesOTitulos.PrecioAlOtorgarse = Convert.ToDecimal(atributo.Value);
                                                            break;

                                                    }
                                                }
                                                percepcion.AccionesOTitulos = accionesOTitulos;
                                            }
                                        }

                                        Nomina.Percepciones.Percepciones.Add(percepcion);
                                    }

                                    // Searched across the whole Nomina element. Each match
                                    // replaces the previous one, so the last
                                    // JubilacionPensionRetiro element is the one kept.
                                    foreach (XmlNode percepcionNode in element.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                                    {
                                        JubilacionPensionRetiroEntity jubilacion = new JubilacionPensionRetiroEntity();

                                        foreach (XmlAttribute atributo in percepcionNode.Attributes)
                                        {
                                            switch (atributo.Name)
                                            {
                                                case "TotalUnaExhibicion":
                                                    jubilacion.TotalUnaExhibicion = Convert.ToDecimal(atributo.Value);
                                                    break;
                                                case "TotalParcialidad":
                                                    jubilacion.TotalParcialidad = Convert.ToDecimal(atributo.Value);
                                                    break;
                                                case "MontoDiario":
                                                    jubilacion.MontoDiario = Convert.ToDecimal(atributo.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    jubilacion.IngresoAcumulable = Convert.ToDecimal(atributo.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    jubilacion.IngresoNoAcumulable = Convert.ToDecimal(atributo.Value);
                                                    break;
                                            }
                                        }
                                        Nomina.Percepciones.JubilacionPensionRetiro = jubilacion;
                                    }

                                    // Same last-wins rule for SeparacionIndemnizacion.
                                    // NumAñosServicio goes through Convert.ToInt32 and throws on a
                                    // decimal value.
                                    foreach (XmlNode percepcionNode in element.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                                    {
                                        SeparacionIndemnizacionEntity separacion = new SeparacionIndemnizacionEntity();

                                        foreach (XmlAttribute atributo in percepcionNode.Attributes)
                                        {
                                            switch (atributo.Name)
                                            {
                                                case "NumAñosServicio":
                                                    separacion.NumAñosServicio = Convert.ToInt32(atributo.Value);
                                                    break;
                                                case "TotalPagado":
                                                    separacion.TotalPagado = Convert.ToDecimal(atributo.Value);
                                                    break;
                                                case "UltimoSueldoMensOrd":
                                                    separacion.UltimoSueldoMensOrd = Convert.ToDecimal(atributo.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    separacion.IngresoAcumulable = Convert.ToDecimal(atributo.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    separacion.IngresoNoAcumulable = Convert.ToDecimal(atributo.Value);
                                                    break;
                                            }
                                        }
                                        Nomina.Percepciones.SeparacionIndemnizacion = separacion;
                                    }
                                }
                            }
                        }
                    }
                    // Reached whether or not the complement held a nomina12:Nomina element.
                    // Without one, Emisor, Receptor and Percepciones stay null and only the
                    // DataSet parts are filled.
                    return Nomina;
                }
                return null;
            }
            catch (Exception ex)
            {
                // Every exception inside the try, including the one thrown for a missing deduction
                // node, is replaced by a plain Exception. Its message is the original message, a
                // newline and the original stack trace. The original is not attached as
                // InnerException, so callers cannot catch by the original exception type.
                throw new Exception(ex.Message + "\n" + ex.StackTrace);
            }
        }

        /// <summary>
        /// Loads the XML at FileName into a DataSet and delegates to the DataSet overload for this
        /// comprobante type. A null or empty path throws.
        /// </summary>
        private NominaEntity CreateNomina12Object(string FileName, CFDlibSerializer.Entities.Cfd32.Comprobante Comprobante)
        {
            try
            {

                if (!string.IsNullOrEmpty(FileName))
                {
                    DataSet ds = new DataSet();
                    // DTDs are prohibited, so a document with a DOCTYPE throws an XmlException.
                    // With no resolver, no external resource is fetched while reading.
                    XmlReaderSettings settings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };
                    using (XmlReader reader = XmlReader.Create(FileName, settings))
                        ds.ReadXml(reader);
                    return CreateNomina12Object(ds, Comprobante);
                }
                // This throw sits inside the try, so its message also passes through the catch
                // below and arrives with a stack trace appended.
                throw new Exception("No pude obtener acceso a la ruta del xml.");
            }
            catch (Exception ex)
            {
                // Rewraps the failure the same way as CreateNomina12Object3_3: the message
                // followed by a newline and the stack trace text, with the original exception type
                // dropped.
                throw new Exception(ex.Message + "\n" + ex.StackTrace);
            }
        }

        /// <summary>
        /// Returns the rows of childTableName nested under parent. It looks for a relation from the
        /// parent's table to that table, as ReadXml creates for nested elements, and uses it so
        /// that only this parent's children come back. When no such relation exists, Select() with
        /// no filter returns every row of the named table, whichever parent they sit under. The
        /// named table must exist, or the lookup yields null and Select throws, which is why both
        /// callers first check Tables.Contains.
        /// </summary>
        private static DataRow[] GetChildRows(DataRow parent, string childTableName)
        {
            // Only the first relation whose child table has the given name is used, and the name
            // comparison is case-sensitive.
            foreach (DataRelation relation in parent.Table.ChildRelations)
                if (relation.ChildTable.TableName == childTableName)
                    return parent.GetChildRows(relation);
            return parent.Table.DataSet.Tables[childTableName].Select();
        }
    }
}
