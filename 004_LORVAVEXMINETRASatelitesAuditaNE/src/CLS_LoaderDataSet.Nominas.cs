/*
 * Turns the payroll complement of a parsed invoice (Comprobante) into data in two forms. For the
 * 1.1 complement, CreateNominaObject_List walks the raw XML elements kept in Complemento.Any and
 * copies attributes into NominaEntity objects with their deductions, earnings, incapacities and
 * overtime. For 1.2, GetNomina12BookDataSet_List takes entities from CreateNomina12Object_List and
 * flattens each one into its own gRecibos DataTable, with one row per movement. Each such row is
 * first filled by FillRowInfoNomina12 with shared payroll, employer, employee and invoice columns,
 * and only then given its movement columns, because that helper writes "0" defaults that would
 * otherwise overwrite them.
 */
using CFDLib.Entities;
using Nomina12 = CFDLib.Entities.Complementos.Nomina12;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using DevExpress.XtraEditors;
using LORVAVEX.EVRERA;
using Org.BouncyCastle.Bcpg;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
public partial class CLS_LoaderDataSet
    { 
        #region NOMINAS 1.1

        /// <summary>
        /// Builds one NominaEntity for each element in Complemento.Any named exactly
        /// "nomina:Nomina". Matching is on the prefixed name, so the same element under another
        /// prefix is skipped. Returns null when Any is null or empty, but an empty list when Any
        /// has elements and none of them is a payroll node, so callers must handle both results.
        /// Any conversion failure ends the whole call, and nothing parsed so far is returned.
        /// </summary>
        public List<NominaEntity> CreateNominaObject_List(Comprobante Comprobante)
        {
            try
            {
                var NominaEntity_List = new List<NominaEntity>();

                if (Comprobante.Complemento.Any == null)
                    return null;
                if (Comprobante.Complemento.Any.Count == 0)
                    return null;

                foreach (XmlElement XmlElement in Comprobante.Complemento.Any)
                {
                    if (XmlElement.Name != "nomina:Nomina")
                        continue;

                    var Nomina = new NominaEntity();
                    // Each payroll node adds exactly one entity to the list, even when it has no
                    // attributes or children.
                    foreach (XmlAttribute XmlAttribute in XmlElement.Attributes)
                    {
                        // Attribute names are lowercased before the switch, so "NumEmpleado" and
                        // "numempleado" land in the same case, and attributes with no matching
                        // case are ignored. Numeric and date values go through Convert, which
                        // throws FormatException on text such as "abc". Convert.ToDateTime reads
                        // the value with the current culture.
                        switch (XmlAttribute.Name.ToLower())
                        {
                            case "version":
                                Nomina.Version = XmlAttribute.Value;
                                break;
                            case "antiguedad":
                                // Antiguedad must be a whole number here: a value such as "12.5"
                                // makes Convert.ToInt32 throw, while NumDiasPagados below accepts
                                // decimals.
                                Nomina.Antiguedad = Convert.ToInt32(XmlAttribute.Value);
                                break;
                            case "banco":
                                Nomina.Banco = XmlAttribute.Value;
                                break;
                            case "clabe":
                                Nomina.Clabe = XmlAttribute.Value;
                                break;
                            case "curp":
                                Nomina.Curp = XmlAttribute.Value;
                                break;
                            case "departamento":
                                Nomina.Departamento = XmlAttribute.Value;
                                break;
                            case "fechafinalpago":
                                Nomina.FechaFinalPago = Convert.ToDateTime(XmlAttribute.Value);
                                break;
                            case "fechainicialpago":
                                Nomina.FechaInicialPago = Convert.ToDateTime(XmlAttribute.Value);
                                break;
                            case "fechainiciorellaboral":
                                Nomina.FechaInicioRelLaboral = Convert.ToDateTime(XmlAttribute.Value);
                                break;
                            case "fechapago":
                                Nomina.FechaPago = Convert.ToDateTime(XmlAttribute.Value);
                                break;
                            case "numdiaspagados":
                                Nomina.NumDiasPagados = Convert.ToDecimal(XmlAttribute.Value);
                                break;
                            case "numempleado":
                                Nomina.NumEmpleado = XmlAttribute.Value;
                                break;
                            case "numseguridadsocial":
                                Nomina.NumSeguridadSocial = XmlAttribute.Value;
                                break;
                            case "periodicidadpago":
                                Nomina.PeriodicidadPago = XmlAttribute.Value;
                                break;
                            case "puesto":
                                Nomina.Puesto = XmlAttribute.Value;
                                break;
                            case "registropatronal":
                                Nomina.RegistroPatronal = XmlAttribute.Value;
                                break;
                            case "riesgopuesto":
                                Nomina.RiesgoPuesto = XmlAttribute.Value;
                                break;
                            case "salariobasecotapor":
                                Nomina.SalarioBaseCotApoor = Convert.ToDecimal(XmlAttribute.Value);
                                break;
                            case "salariodiariointegrado":
                                Nomina.SalarioDiarioIntegrado = Convert.ToDecimal(XmlAttribute.Value);
                                break;
                            case "tipocontrato":
                                Nomina.TipoContrato = XmlAttribute.Value;
                                break;
                            case "tipojornada":
                                Nomina.TipoJornada = XmlAttribute.Value;
                                break;
                            case "tiporegimen":
                                // TipoRegimen is stored as an int, so a code with leading zeros
                                // such as "02" becomes 2.
                                Nomina.TipoRegimen = Convert.ToInt32(XmlAttribute.Value);
                                break;
                            default:
                                break;
                        }
                    }

                    // GetElementsByTagName searches all descendants of the payroll node, not only
                    // its direct children, and matches on the qualified name including the
                    // "nomina:" prefix.
                    foreach (XmlElement XmlElement_Deduccion in XmlElement.GetElementsByTagName("nomina:Deducciones"))
                    {
                        if (XmlElement_Deduccion.Name != "nomina:Deducciones")
                            continue;

                        // A fresh list is created for each Deducciones node, so detail items never
                        // mix between groups.
                        var Deducciones = new DeduccionesEntity();
                        Deducciones.DeduccionEntity = new List<DeduccionEntity>();

                        foreach (XmlAttribute XmlAttribute in XmlElement_Deduccion.Attributes)
                        {
                            switch (XmlAttribute.Name.ToLower())
                            {
                                case "totalexento":
                                    Deducciones.TotalExento = Convert.ToDecimal(XmlAttribute.Value);
                                    break;
                                case "totalgravado":
                                    Deducciones.TotalGravado = Convert.ToDecimal(XmlAttribute.Value);
                                    break;
                                default:
                                    break;
                            }
                        }

                        // Detail items are searched only under this group, so a Deduccion placed
                        // outside any Deducciones node is never collected.
                        foreach (XmlElement XmlElement_Detalle in XmlElement_Deduccion.GetElementsByTagName("nomina:Deduccion"))
                        {
                            if (XmlElement_Detalle.Name != "nomina:Deduccion")
                                continue;

                            var Deduccion = new DeduccionEntity();
                            foreach (XmlAttribute XmlAttribute in XmlElement_Detalle.Attributes)
                            {
                                switch (XmlAttribute.Name.ToLower())
                                {
                                    case "clave":
                                        Deduccion.Clave = XmlAttribute.Value;
                                        break;
                                    case "concepto":
                                        Deduccion.Concepto = XmlAttribute.Value;
                                        break;
                                    case "importeexento":
                                        Deduccion.ImporteExento = Convert.ToDecimal(XmlAttribute.Value);
                                        break;
                                    case "importegravado":
                                        Deduccion.ImporteGravado = Convert.ToDecimal(XmlAttribute.Value);
                                        break;
                                    case "tipodeduccion":
                                        Deduccion.TipoDeduccion = XmlAttribute.Value;
                                        break;
                                    default:
                                        break;
                                }
                            }

                            Deducciones.DeduccionEntity.Add(Deduccion);
                        }

                        // The assignment happens inside the loop, so if one payroll node held
                        // several Deducciones groups, the last one read is the one kept.
                        Nomina.DeduccionesEntity = Deducciones;
                    }

                    // Earnings follow the same pattern as deductions: group totals first, then one
                    // PercepcionEntity per nested Percepcion node.
                    foreach (XmlElement XmlElement_Percepcion in XmlElement.GetElementsByTagName("nomina:Percepciones"))
                    {
                        if (XmlElement_Percepcion.Name != "nomina:Percepciones")
                            continue;

                        var Percepciones = new PercepcionesEntity();
                        Percepciones.PersepcionEntity = new List<PercepcionEntity>();

                        foreach (XmlAttribute XmlAttribute in XmlElement_Percepcion.Attributes)
                        {
                            switch (XmlAttribute.Name.ToLower())
                            {
                                case "totalexento":
                                    Percepciones.TotalExento = Convert.ToDecimal(XmlAttribute.Value);
                                    break;
                                case "totalgravado":
                                    Percepciones.TotalGravado = Convert.ToDecimal(XmlAttribute.Value);
                                    break;
                                default:
                                    break;
                            }
                        }

                        foreach (XmlElement XmlElement_Detalle in XmlElement_Percepcion.GetElementsByTagName("nomina:Percepcion"))
                        {
                            if (XmlElement_Detalle.Name != "nomina:Percepcion")
                                continue;

                            var Percepcion = new PercepcionEntity();
                            foreach (XmlAttribute XmlAttribute in XmlElement_Detalle.Attributes)
                            {
                                switch (XmlAttribute.Name.ToLower())
                                {
                                    case "clave":
                                        Percepcion.Clave = XmlAttribute.Value;
                                        break;
                                    case "concepto":
                                        Percepcion.Concepto = XmlAttribute.Value;
                                        break;
                                    case "importeexento":
                                        Percepcion.ImporteExento = Convert.ToDecimal(XmlAttribute.Value);
                                        break;
                                    case "importegravado":
                                        Percepcion.ImporteGravado = Convert.ToDecimal(XmlAttribute.Value);
                                        break;
                                    case "tipopercepcion":
                                        Percepcion.TipoPercepcion = XmlAttribute.Value;
                                        break;
                                    default:
                                        break;
                                }
                            }

                            Percepciones.PersepcionEntity.Add(Percepcion);
                        }

                        // As with deductions, only the last Percepciones group read is kept on the
                        // entity.
                        Nomina.PercepcionesEntity = Percepciones;
                    }

                    // Incapacities have no group totals. The list is assigned whenever an
                    // Incapacidades node exists, even if it holds no Incapacidad items, which
                    // leaves IncapacidadEntity as an empty list rather than untouched.
                    foreach (XmlElement XmlElement_Incapacidad in XmlElement.GetElementsByTagName("nomina:Incapacidades"))
                    {
                        if (XmlElement_Incapacidad.Name != "nomina:Incapacidades")
                            continue;
                        var Incapacidades = new List<IncapacidadEntity>();
                        foreach (XmlElement XmlElement_Detalle in XmlElement_Incapacidad.GetElementsByTagName("nomina:Incapacidad"))
                        {
                            if (XmlElement_Detalle.Name != "nomina:Incapacidad")
                                continue;
                            var Incapacidad = new IncapacidadEntity();
                            foreach (XmlAttribute XmlAttribute in XmlElement_Detalle.Attributes)
                            {
                                switch (XmlAttribute.Name.ToLower())
                                {
                                    case "descuento":
                                        Incapacidad.Descuento = Convert.ToDecimal(XmlAttribute.Value);
                                        break;
                                    case "diasincapacidad":
                                        Incapacidad.DiasIncapacidad = Convert.ToDecimal(XmlAttribute.Value);
                                        break;
                                    case "tipoincapacidad":
                                        Incapacidad.TipoIncapacidad = Convert.ToInt32(XmlAttribute.Value);
                                        break;
                                    default:
                                        break;
                                }
                            }

                            Incapacidades.Add(Incapacidad);
                        }

                        Nomina.IncapacidadEntity = Incapacidades;
                    }

                    // Overtime nodes are searched anywhere below the payroll node rather than
                    // inside a group. The list is created once per payroll node, so entries from
                    // different nodes never mix.
                    List<HoraExtraEntity> HorasExtra_List = new List<HoraExtraEntity>();
                    foreach (XmlElement XmlElement_Percepcion in XmlElement.GetElementsByTagName("nomina:HorasExtra"))
                    {
                        if (XmlElement_Percepcion.Name != "nomina:HorasExtra")
                            continue;

                        var horaExtra = new HoraExtraEntity();
                        foreach (XmlAttribute XmlAttribute in XmlElement_Percepcion.Attributes)
                        {
                            switch (XmlAttribute.Name.ToLower())
                            {
                                case "dias":
                                    // Dias and HorasExtra must be whole numbers, while
                                    // ImportePagado accepts decimals.
                                    horaExtra.Dias = Convert.ToInt32(XmlAttribute.Value);
                                    break;
                                case "horasextra":
                                    horaExtra.HorasExtra = Convert.ToInt32(XmlAttribute.Value);
                                    break;
                                case "importepagado":
                                    horaExtra.ImportePagado = Convert.ToDecimal(XmlAttribute.Value);
                                    break;
                                case "tipohoras":
                                    horaExtra.TipoHoras = XmlAttribute.Value;
                                    break;
                                default:
                                    break;
                            }
                        }

                        HorasExtra_List.Add(horaExtra);
                    }

                    // HorasExtraEntity is set only when at least one HorasExtra node was found.
                    // Otherwise it keeps whatever value the new NominaEntity started with.
                    if (HorasExtra_List.Count > 0)
                        Nomina.HorasExtraEntity = HorasExtra_List;

                    NominaEntity_List.Add(Nomina);
                }

                return NominaEntity_List;
            }
            catch (Exception Ex)
            {
                // Any failure is rethrown as a plain Exception whose message carries the original
                // message and stack trace. The original exception type and InnerException are not
                // kept, so callers cannot catch FormatException specifically.
                throw new Exception(Ex.Message + "\n" + Ex.StackTrace);
            }
        }

        #endregion

        #region NOMINAS 1.2

        /// <summary>
        /// Returns one DataTable per payroll entry that yields at least one row. Each row combines
        /// the shared columns with one movement. FileName is passed only to
        /// CreateNomina12Object_List, and UUID goes into every row's ClaveNomina. On any exception
        /// the method returns null instead of a partial list, so callers must tell null (failure)
        /// apart from an empty list (no rows).
        /// </summary>
        public List<DataTable> GetNomina12BookDataSet_List(string FileName, Comprobante Comprobante, string UUID)
        {
            var DataTable_List = new List<DataTable>();
            try
            {
                // i counts every payroll entry, including entries whose table is later dropped for
                // having no rows, so table names can skip numbers. For example, if the second of
                // three entries has no rows, the list holds gRecibos1 and gRecibos3.
                int i = 0;
                var NominaEntity_List = CreateNomina12Object_List(FileName, Comprobante);
                foreach (Nomina12.NominaEntity Nomina in NominaEntity_List)
                {
                    i = i + 1;
                    // Called once per payroll entry, so each entry gets its own table with the
                    // gRecibos schema.
                    var dtNomina = CLS_SchemaTables.gRecibos();
                    dtNomina.TableName = String.Format("gRecibos{0}", i);

                    #region SUBCONTRATACION

                    // Adds one row per subcontracting record, carrying the shared columns plus the
                    // RFC and time share. No TipoMovimiento or Procesado value is set for these
                    // rows here.
                    if (Nomina.Receptor.SubContrataciones != null)
                    {
                        foreach (Nomina12.SubContratacionEntity SubContratacion in Nomina.Receptor.SubContrataciones)
                        {
                            //USO DE LA FUNCION CREADA
                            var drNomina = dtNomina.NewRow();
                            drNomina = FillRowInfoNomina12(Comprobante, Nomina, dtNomina.NewRow(), UUID);
                            drNomina["SubRFCLabora"] = SubContratacion.RfcLabora;
                            drNomina["SubPorcentajeTiempo"] = SubContratacion.PorcentajeTiempo;
                            dtNomina.Rows.Add(drNomina);
                        }
                    }

                    #endregion

                    #region DEDUCCIONES

                    // Rows are added only when the deduction group exists and lists at least one
                    // deduction. Each deduction becomes one "D" row, with its amount in
                    // DeduccionImporte.
                    if (Nomina.Deducciones != null && Nomina.Deducciones.Deducciones.Count > 0)
                    {
                        foreach (Nomina12.DeduccionEntity Deducciones in Nomina.Deducciones.Deducciones)
                        {
                            //USO DE LA FUNCION CREADA
                            var drNomina = dtNomina.NewRow();
                            drNomina = FillRowInfoNomina12(Comprobante, Nomina, dtNomina.NewRow(), UUID);
                            drNomina["TipoMovimiento"] = "D";
                            drNomina["TipoPercepcion_Deduccion"] = Deducciones.TipoDeduccion;
                            drNomina["Clave"] = Deducciones.Clave;
                            drNomina["Concepto"] = Deducciones.Concepto;
                            drNomina["DeduccionImporte"] = Deducciones.Importe;
                            drNomina["Procesado"] = 1;
                            dtNomina.Rows.Add(drNomina);
                        }
                    }

                    #endregion

                    #region PERCEPCIONES

                    // Each earning yields one "P" row and may add "H" rows for its overtime.
                    // Pension and severance rows are added once per entry, as described below.
                    // Rows go into the table in that order, so each P row is directly followed by
                    // its own H rows.
                    if (Nomina.Percepciones != null && Nomina.Percepciones.Percepciones.Count > 0)
                    {
                        foreach (Nomina12.PercepcionEntity Percepciones in Nomina.Percepciones.Percepciones)
                        {
                            var drNomina = dtNomina.NewRow();

                            #region ACREATE PRIMERA FILA DE LA PERCEPCION

                            // FillRowInfoNomina12 is called before the movement columns are set
                            // because it writes "0" into the overtime and incapacity columns; any
                            // of those set earlier would be lost.
                            drNomina = FillRowInfoNomina12(Comprobante, Nomina, dtNomina.NewRow(), UUID);
                            drNomina["TipoMovimiento"] = "P";
                            drNomina["TipoPercepcion_Deduccion"] = Percepciones.TipoPercepcion;
                            drNomina["Clave"] = Percepciones.Clave;
                            drNomina["Concepto"] = Percepciones.Concepto;
                            drNomina["ImporteExento"] = Percepciones.ImporteExento;
                            drNomina["ImporteGravado"] = Percepciones.ImporteGravado;
                            drNomina["Procesado"] = 1;

                            // Stock-option values are written only when the earning carries
                            // AccionesOTitulos. Otherwise those two columns are not set.
                            if (Percepciones.AccionesOTitulos != null)
                            {
                                drNomina["AccionValorMercado"] = Percepciones.AccionesOTitulos.ValorMercado;
                                drNomina["AccionPrecioAlOtorgarse"] = Percepciones.AccionesOTitulos.PrecioAlOtorgarse;
                            }
                            dtNomina.Rows.Add(drNomina);

                            #endregion

                            #region HORAS EXTRA

                            // Adds one "H" row per overtime record. Each repeats the parent
                            // earning's type, key, concept, amounts and Procesado, then replaces
                            // the "0" overtime defaults from FillRowInfoNomina12 with the real
                            // days, type, hours and amount paid. For example, an earning with two
                            // overtime records gives one P row and two H rows, all with the same
                            // Clave.
                            if (Percepciones.HorasExtra != null)
                            {
                                foreach (Nomina12.HorasExtraEntity HorasExtra in Percepciones.HorasExtra)
                                {
                                    drNomina = dtNomina.NewRow();
                                    drNomina = FillRowInfoNomina12(Comprobante, Nomina, dtNomina.NewRow(), UUID);
                                    drNomina["TipoPercepcion_Deduccion"] = Percepciones.TipoPercepcion;
                                    drNomina["Clave"] = Percepciones.Clave;
                                    drNomina["Concepto"] = Percepciones.Concepto;
                                    drNomina["ImporteExento"] = Percepciones.ImporteExento;
                                    drNomina["ImporteGravado"] = Percepciones.ImporteGravado;
                                    drNomina["Procesado"] = 1;
                                    drNomina["TipoMovimiento"] = "H";
                                    drNomina["DiasHorasExtra"] = HorasExtra.Dias;
                                    drNomina["TipoHorasExtra"] = HorasExtra.TipoHoras;
                                    drNomina["HorasExtra"] = HorasExtra.HorasExtra;
                                    drNomina["ImportePagadoHorasExtra"] = HorasExtra.ImportePagado;
                                    dtNomina.Rows.Add(drNomina);
                                }
                            }

                            #endregion

                            #region JUBILACIONES - PENSIONES - RETIRO

                            // This block sits inside the loop over single earnings but reads the
                            // pension data of the whole earnings group, so the "J" row is added
                            // only while handling the first earning, once per payroll entry.
                            if (Nomina.Percepciones.JubilacionPensionRetiro != null && ReferenceEquals(Percepciones, Nomina.Percepciones.Percepciones.First()))
                            {
                                drNomina = dtNomina.NewRow();
                                drNomina = FillRowInfoNomina12(Comprobante, Nomina, dtNomina.NewRow(), UUID);

                                // The "J" row carries the shared columns plus the five pension
                                // totals. No earning key or concept is written to it.
                                drNomina["TipoMovimiento"] = "J";
                                drNomina["JubTotalPagado"] = Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion;
                                drNomina["JubTotalParcialidad"] = Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad;
                                drNomina["JubMontoDiario"] = Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario;
                                drNomina["JubIngresoAcumulable"] = Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable;
                                drNomina["JubIngresoNoAcumulable"] = Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable;

                                dtNomina.Rows.Add(drNomina);
                            }

                            #endregion

                            #region SEPARACION_INDEMNIZACION

                            // Like the pension block, this adds one "S" row per payroll entry,
                            // while handling the first earning in the group.
                            if (Nomina.Percepciones.SeparacionIndemnizacion != null && ReferenceEquals(Percepciones, Nomina.Percepciones.Percepciones.First()))
                            {
                                drNomina = dtNomina.NewRow();
                                drNomina = FillRowInfoNomina12(Comprobante, Nomina, dtNomina.NewRow(), UUID);

                                // The "S" row carries the shared columns plus the severance
                                // figures: total paid, years of service, last ordinary monthly
                                // salary, and accumulable and non-accumulable income.
                                drNomina["TipoMovimiento"] = "S";
                                drNomina["SepTotalPagado"] = Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado;
                                drNomina["SepNumAniosServicio"] = Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio;
                                drNomina["SepUltimoSueldoMensOrd"] = Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd;
                                drNomina["SepIngresoAcumulable"] = Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable;
                                drNomina["SepIngresoNoAcumulable"] = Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable;

                                dtNomina.Rows.Add(drNomina);
                            }

                            #endregion
                        }
                    }

                    #endregion

                    #region OTROS PAGOS

                    // Other-payment rows are marked "O" and use their own key, concept and amount
                    // columns, separate from the earning and deduction columns.
                    if (Nomina.OtrosPagos != null && Nomina.OtrosPagos.Count > 0)
                    {
                        foreach (Nomina12.OtroPagoEntity OtrosPagos in Nomina.OtrosPagos)
                        {
                            //USO DE LA FUNCION CREADA
                            var drNomina = dtNomina.NewRow();
                            drNomina = FillRowInfoNomina12(Comprobante, Nomina, dtNomina.NewRow(), UUID);
                            drNomina["TipoMovimiento"] = "O";
                            drNomina["TipoOtroPago"] = OtrosPagos.TipoOtroPago;
                            drNomina["OtroPagoClave"] = OtrosPagos.Clave;
                            drNomina["OtroPagoConcepto"] = OtrosPagos.Concepto;
                            drNomina["OtroPagoImporte"] = OtrosPagos.Importe;
                            drNomina["Procesado"] = 1;

                            // The subsidy and balance-compensation columns are filled only when
                            // the payment carries those nodes. A payment may carry either one,
                            // both or neither.
                            if (OtrosPagos.SubsidioAlEmpleo != null)
                                drNomina["OtroPagoSubsidioCausado"] = OtrosPagos.SubsidioAlEmpleo.SubsidioCausado;

                            if (OtrosPagos.CompensacionSaldosAFavor != null)
                            {
                                drNomina["CompensacionAnio"] = OtrosPagos.CompensacionSaldosAFavor.Año;
                                drNomina["CompensacionRemanenteSalFav"] = OtrosPagos.CompensacionSaldosAFavor.RemanenteSalFav;
                                drNomina["CompensacionSaldoAFavor"] = OtrosPagos.CompensacionSaldosAFavor.SaldoAFavor;
                            }
                            dtNomina.Rows.Add(drNomina);
                        }
                    }

                    #endregion

                    #region INCAPACIDADES

                    // Adds one "I" row per incapacity. DiasIncapacidad and TipoIncapacidad replace
                    // the "0" defaults from FillRowInfoNomina12, while the amount goes to
                    // ImporteMonetario, so DescuentoIncapacidad stays "0" on these rows.
                    if (Nomina.Incapacidades != null && Nomina.Incapacidades.Count > 0)
                    {
                        foreach (Nomina12.IncapacidadEntity Incapacidades in Nomina.Incapacidades)
                        {
                            //USO DE LA FUNCION CREADA
                            var drNomina = dtNomina.NewRow();
                            drNomina = FillRowInfoNomina12(Comprobante, Nomina, dtNomina.NewRow(), UUID);
                            drNomina["TipoMovimiento"] = "I";
                            drNomina["DiasIncapacidad"] = Incapacidades.DiasIncapacidad;
                            drNomina["TipoIncapacidad"] = Incapacidades.TipoIncapacidad;
                            drNomina["ImporteMonetario"] = Incapacidades.ImporteMonetario;
                            drNomina["Procesado"] = 1;
                            dtNomina.Rows.Add(drNomina);
                        }
                    }

                    #endregion

                    // An entry that produced no rows of any kind adds no table, though i has still
                    // advanced for it.
                    if (dtNomina.Rows.Count > 0)
                        DataTable_List.Add(dtNomina);
                }

                return DataTable_List;
            }
            catch (Exception)
            {
                // Any exception, including one thrown while filling shared columns, discards all
                // tables built so far.
                return null;
            }
        }

        #endregion

        /// <summary>
        /// Fills the columns shared by every row of an entry: payroll dates and days, employer and
        /// employee data from the complement, and invoice data and totals from the Comprobante. It
        /// writes into the row it is given and returns that same row. It must run before the caller
        /// sets movement columns, because it resets the overtime and incapacity columns to "0". It
        /// throws if the invoice has no Receptor, no Domicilio or no Conceptos, and
        /// GetNomina12BookDataSet_List turns that into a null result.
        /// </summary>
        private DataRow FillRowInfoNomina12(Comprobante Comprobante, Nomina12.NominaEntity Nomina, DataRow Row, string UUID)
        {

            #region COMPLEMENTO_NOMINA_12

            Row["Version"] = Nomina.Version;
            Row["TipoNomina"] = Nomina.TipoNomina;
            // Dates with a year before 1753, such as an unset DateTime whose year is 1, are
            // replaced by the fixed substitute in year 1754, while a real payment date passes
            // through unchanged. 1753 is the earliest year the SQL Server datetime type accepts.
            Row["FechaPago"] = Nomina.FechaPago.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaPago;
            Row["FechaInicialPago"] = Nomina.FechaInicialPago.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaInicialPago;
            Row["FechaFinalPago"] = Nomina.FechaFinalPago.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaFinalPago;
            Row["NumDiasPagados"] = Nomina.NumDiasPagados;

            #region EMISOR

            if (Nomina.Emisor != null)
            {
                // Missing employer text fields are written as DBNull.Value.ToString(), which is a
                // string, while the else branch below writes DBNull itself. So a present Emisor
                // with a null field and an absent Emisor store different values.
                Row["EmisorCurp"] = Nomina.Emisor.Curp == null ? DBNull.Value.ToString() : Nomina.Emisor.Curp;
                Row["RegistroPatronal"] = Nomina.Emisor.RegistroPatronal == null ? DBNull.Value.ToString() : Nomina.Emisor.RegistroPatronal;
                Row["RfcPatronOrigen"] = Nomina.Emisor.RfcPatronOrigen == null ? DBNull.Value.ToString() : Nomina.Emisor.RfcPatronOrigen;

                if (Nomina.Emisor.EntidadSNCF != null)
                {
                    Row["OrigenRecurso"] = Nomina.Emisor.EntidadSNCF.OrigenRecurso == null ? DBNull.Value.ToString() : Nomina.Emisor.EntidadSNCF.OrigenRecurso;
                    // A MontoRecursoPropio of 0 is stored as DBNull, so a zero amount and a
                    // missing one look the same in the table. The (object) cast lets both branches
                    // of the conditional share one type.
                    Row["MontoRecursoPropio"] = Nomina.Emisor.EntidadSNCF.MontoRecursoPropio == 0 ? (object)DBNull.Value : Nomina.Emisor.EntidadSNCF.MontoRecursoPropio;
                }
                else
                {
                    Row["OrigenRecurso"] = DBNull.Value;
                    Row["MontoRecursoPropio"] = DBNull.Value;
                }

            }
            else
            {
                Row["EmisorCurp"] = DBNull.Value;
                Row["RegistroPatronal"] = DBNull.Value;
                Row["RfcPatronOrigen"] = DBNull.Value;
                Row["OrigenRecurso"] = DBNull.Value;
                Row["MontoRecursoPropio"] = DBNull.Value;
            }

            #endregion

            #region DATOS_LABORALES_EMPLEADOS

            // The same null rule as the employer block applies here. Null fields of a present
            // Receptor become DBNull.Value.ToString(), while an absent Receptor sets every
            // employee column to DBNull.
            if (Nomina.Receptor != null)
            {
                Row["CURP"] = Nomina.Receptor.Curp == null ? DBNull.Value.ToString() : Nomina.Receptor.Curp;
                Row["NumSeguridadSocial"] = Nomina.Receptor.NumSeguridadSocial == null ? DBNull.Value.ToString() : Nomina.Receptor.NumSeguridadSocial;
                // FechaInicioRelLaboral follows the same substitution for years before 1753 as the
                // payment dates.
                Row["FechaInicioRelLaboral"] = Nomina.Receptor.FechaInicioRelLaboral.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.Receptor.FechaInicioRelLaboral;
                Row["Antiguedad"] = Nomina.Receptor.Antigüedad == null ? DBNull.Value.ToString() : Nomina.Receptor.Antigüedad;
                Row["TipoContrato"] = Nomina.Receptor.TipoContrato == null ? DBNull.Value.ToString() : Nomina.Receptor.TipoContrato;
                Row["Sindicalizado"] = Nomina.Receptor.Sindicalizado == null ? DBNull.Value.ToString() : Nomina.Receptor.Sindicalizado;
                Row["TipoJornada"] = Nomina.Receptor.TipoJornada == null ? DBNull.Value.ToString() : Nomina.Receptor.TipoJornada;
                Row["TipoRegimen"] = Nomina.Receptor.TipoRegimen == null ? DBNull.Value.ToString() : Nomina.Receptor.TipoRegimen;
                Row["NumEmpleado"] = Nomina.Receptor.NumEmpleado == null ? DBNull.Value.ToString() : Nomina.Receptor.NumEmpleado;
                Row["Departamento"] = Nomina.Receptor.Departamento == null ? DBNull.Value.ToString() : Nomina.Receptor.Departamento;
                // Only Puesto is passed through Funciones.sqlEscape before being stored; the other
                // text fields are copied as read.
                Row["Puesto"] = Nomina.Receptor.Puesto == null ? DBNull.Value.ToString() : LORVAVEX.EVRERA.Funciones.sqlEscape(Nomina.Receptor.Puesto);
                Row["RiesgoPuesto"] = Nomina.Receptor.RiesgoPuesto == null ? DBNull.Value.ToString() : Nomina.Receptor.RiesgoPuesto;
                Row["PeriodicidadPago"] = Nomina.Receptor.PeriodicidadPago == null ? DBNull.Value.ToString() : Nomina.Receptor.PeriodicidadPago;
                Row["Banco"] = Nomina.Receptor.Banco == null ? DBNull.Value.ToString() : Nomina.Receptor.Banco;
                Row["CuentaBancaria"] = Nomina.Receptor.CuentaBancaria == null ? DBNull.Value.ToString() : Nomina.Receptor.CuentaBancaria;
                Row["SalarioBaseCotApor"] = Nomina.Receptor.SalarioBaseCotApor == 0 ? 0 : Nomina.Receptor.SalarioBaseCotApor;
                Row["SalarioDiarioIntegrado"] = Nomina.Receptor.SalarioDiarioIntegrado == 0 ? 0 : Nomina.Receptor.SalarioDiarioIntegrado;
                Row["ClaveEntFed"] = Nomina.Receptor.ClaveEntFed == null ? DBNull.Value.ToString() : Nomina.Receptor.ClaveEntFed;
            }
            else
            {
                Row["CURP"] = DBNull.Value;
                Row["NumSeguridadSocial"] = DBNull.Value;
                Row["FechaInicioRelLaboral"] = DBNull.Value;
                Row["Antiguedad"] = DBNull.Value;
                Row["TipoContrato"] = DBNull.Value;
                Row["Sindicalizado"] = DBNull.Value;
                Row["TipoJornada"] = DBNull.Value;
                Row["TipoRegimen"] = DBNull.Value;
                Row["NumEmpleado"] = DBNull.Value;
                Row["Departamento"] = DBNull.Value;
                Row["Puesto"] = DBNull.Value;
                Row["RiesgoPuesto"] = DBNull.Value;
                Row["PeriodicidadPago"] = DBNull.Value;
                Row["Banco"] = DBNull.Value;
                Row["CuentaBancaria"] = DBNull.Value;
                Row["SalarioBaseCotApor"] = DBNull.Value;
                Row["SalarioDiarioIntegrado"] = DBNull.Value;
                Row["ClaveEntFed"] = DBNull.Value;
                // The subcontracting columns are cleared only in this branch. When Receptor
                // exists, they are left for the subcontracting loop to set.
                Row["SubRFCLabora"] = DBNull.Value;
                Row["SubPorcentajeTiempo"] = DBNull.Value;
            }

            #endregion

            #endregion

            #region CFDI

            // Serie and folio are joined with no separator, and C# treats a null operand as empty.
            // So serie "A" with folio "120" gives "A120", and a null serie gives just "120".
            Row["Series_Folios"] = Comprobante.serie + Comprobante.folio;
            Row["Folio"] = Comprobante.folio;
            Row["Serie"] = Comprobante.serie;
            Row["Sucursal"] = 1;
            Row["Moneda"] = Comprobante.Moneda;

            if (Comprobante.TipoCambio != null && !String.IsNullOrEmpty(Comprobante.TipoCambio.ToString()))
            {
                double d;
                if (double.TryParse(Comprobante.TipoCambio.ToString(), out d))
                {
                    Row["TipodeCambio"] = Convert.ToDouble(Comprobante.TipoCambio);
                }
            }

            // NoControl, Email and IVAImporte are set to DBNull on every payroll row.
            Row["NoControl"] = DBNull.Value;
            Row["MetodoPago"] = Comprobante.metodoDePago;
            Row["CondicionesDePago"] = Comprobante.condicionesDePago;
            Row["FormaPago"] = Comprobante.formaDePago;
            // Receptor and its Domicilio are dereferenced without null checks, so an invoice
            // lacking either one throws here.
            Row["RFC"] = Comprobante.Receptor.rfc;
            Row["RazonSocial"] = Comprobante.Receptor.nombre;
            Row["Calle"] = Comprobante.Receptor.Domicilio.calle;
            Row["NoExterior"] = Comprobante.Receptor.Domicilio.noExterior;
            Row["NoInterior"] = Comprobante.Receptor.Domicilio.noInterior;
            Row["Referencia"] = Comprobante.Receptor.Domicilio.referencia;
            Row["Colonia"] = Comprobante.Receptor.Domicilio.colonia;
            Row["Localidad"] = Comprobante.Receptor.Domicilio.localidad;
            Row["Municipio"] = Comprobante.Receptor.Domicilio.municipio;
            Row["Estado"] = Comprobante.Receptor.Domicilio.estado;
            Row["Pais"] = Comprobante.Receptor.Domicilio.pais;
            Row["CodigoPostal"] = Comprobante.Receptor.Domicilio.codigoPostal;
            Row["Email"] = DBNull.Value;
            // Subtotal is earnings plus other payments, and Total subtracts deductions from that.
            // For example, with TotalPercepciones 10000, TotalOtrosPagos 500 and TotalDeducciones
            // 1500, Subtotal is 10500 and Total is 9000. Both values come from the payroll
            // complement, not from the invoice totals.
            Row["Subtotal"] = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos;
            Row["IVAImporte"] = DBNull.Value;
            Row["ErrorMessage"] = "Importado OK";
            Row["Total"] = (Nomina.TotalPercepciones + Nomina.TotalOtrosPagos) - Nomina.TotalDeducciones;
            // Only the first concept's description is used, so an invoice with no concepts throws
            // here.
            Row["ConceptoPago"] = Comprobante.Conceptos[0].descripcion;
            // ClaveNomina reads values already placed in this row, so RFC, NumEmpleado and
            // ConceptoPago must be assigned above this line. The pay dates are taken from Nomina
            // directly, so the substitution for years before 1753 does not apply to them.
            Row["ClaveNomina"] = CrearClaveNomina(Row["RFC"].ToString().Trim(), Row["NumEmpleado"].ToString().Trim(), Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row["ConceptoPago"].ToString().Trim(), UUID);
            
            Row["DiasHorasExtra"] = "0";
            Row["HorasExtra"] = "0";
            Row["ImportePagadoHorasExtra"] = "0";
            Row["HorasExtra"] = "0";
            Row["TipoHorasExtra"] = "0";
            Row["DescuentoIncapacidad"] = "0";

            Row["DiasIncapacidad"] = "0";
            Row["TipoIncapacidad"] = "0";

            #endregion

            return Row;
        }
    }
}
