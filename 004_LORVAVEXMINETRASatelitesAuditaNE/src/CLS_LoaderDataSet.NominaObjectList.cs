/*
 * Turns the payroll complements attached to an already deserialized Comprobante into NominaEntity
 * objects, one for each complement element named nomina12:Nomina. The one method walks the
 * XmlElement list in Comprobante.Complemento.Any and copies each known attribute into a new
 * entity. It then goes down into the Emisor, Receptor, Percepciones, Deducciones, OtrosPagos and
 * Incapacidades sections with GetElementsByTagName, builds nested entities for each and attaches
 * them to the Nomina. Attribute names are lowercased before matching and unknown attributes are
 * ignored; numeric and date text goes through the Convert class, so malformed values throw. Any
 * exception is wrapped again in a plain Exception that carries the original message and stack
 * trace, and the result lives only in the returned list.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;

using CFDLib;
using CFDLib.Core;
using CFDLib.Entities;
using CFDLib.Enums;
using CFDLib.Factories;
using CFDLib.BusinessLayer;
using CFDLib.Services.SAT.v3._3;

using CFDLib.Entities.Complementos.Nomina12;
using CFDlibSerializer.Entities.Cfd32;
using Guardata.Data.SQl.GD.Enums;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Helpers;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Helpers.Binding;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Audita.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Audita.Procesos.MasterData;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Audita.Manejadores;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Validaciones;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Seguridad;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Procesos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Global;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Procesos.IO;
using System.Xml.XPath;
using System.Xml.Serialization;
#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Returns null when the complement collection is null or empty. Returns an empty list when
        /// the collection has elements but none of them is named nomina12:Nomina. Otherwise returns
        /// one NominaEntity for each matching element, in the order of the collection. For example,
        /// a Complemento holding one other complement element and one nomina12:Nomina element gives
        /// a list of one entity. Comprobante and its Complemento must be non-null; otherwise the
        /// first check dereferences null, and the catch at the end rethrows that as a plain
        /// Exception.
        /// </summary>
        private List<NominaEntity> CreateNomina12Object_List(string FileName, Comprobante Comprobante)
        {
            // The try covers the whole body, so every failure ends up in the single catch at the
            // end: a file read, a null dereference, or a number or date that fails to parse.
            try
            {
                // A null or empty FileName skips the file step entirely, and parsing then relies
                // only on the Comprobante argument.
                if (!string.IsNullOrEmpty(FileName))
                {
                    DataSet DtsXML = new DataSet();
                    // DataSet.ReadXml loads the named file; a missing or unparsable file throws
                    // here, before any complement is inspected.
                    DtsXML.ReadXml(FileName);
                }

                // The list is created before the guard checks, but those checks return null rather
                // than this list, so callers must handle both a null result and an empty one.
                List<NominaEntity> Lst_Nomina12 = new List<NominaEntity>();

                // Only Any is tested for null; Complemento itself is dereferenced here without a
                // test.
                if (Comprobante.Complemento.Any == null)
                    return null;

                // An empty collection also returns null, the same as a null one, so the caller
                // cannot tell the two apart.
                if (Comprobante.Complemento.Any.Count == 0)
                    return null;

                // The foreach casts each item of Any to XmlElement. The name test compares the
                // full qualified name with ordinal, case-sensitive equality, so the prefix must be
                // exactly nomina12. An element in the same namespace but bound to a different
                // prefix is skipped, as is every other complement, such as a fiscal stamp.
                foreach (XmlElement complemento in Comprobante.Complemento.Any)
                {
                    if (complemento.Name != "nomina12:Nomina")
                        continue;

                    // A fresh entity is built for each matching complement. A property whose
                    // attribute is absent from the XML keeps the value NominaEntity starts with,
                    // and a section whose element is absent is never assigned below.
                    NominaEntity Nomina = new NominaEntity();
                    foreach (XmlAttribute attribute in complemento.Attributes)
                    {
                        // Names are lowercased with the current culture before the switch, and
                        // every case label is lowercase. So TotalPercepciones and
                        // totalpercepciones both match. Attributes with no label, including
                        // namespace declarations such as xmlns:nomina12 that XmlElement.Attributes
                        // also returns, fall through with no effect.
                        switch (attribute.Name.ToLower())
                        {
                            case "version":
                                Nomina.Version = attribute.Value;
                                break;
                            case "tiponomina":
                                Nomina.TipoNomina = attribute.Value;
                                break;
                            case "totalpercepciones":
                                // Convert.ToDecimal(string) parses with the current thread culture
                                // and throws FormatException on an empty or non-numeric value. For
                                // example, TotalPercepciones="1500.00" gives 1500.00m under a
                                // culture whose decimal separator is a period.
                                Nomina.TotalPercepciones = Convert.ToDecimal(attribute.Value);
                                break;
                            case "totaldeducciones":
                                Nomina.TotalDeducciones = Convert.ToDecimal(attribute.Value);
                                break;
                            case "totalotrospagos":
                                Nomina.TotalOtrosPagos = Convert.ToDecimal(attribute.Value);
                                break;
                            case "numdiaspagados":
                                // NumDiasPagados is converted to decimal rather than to an
                                // integer, so a fractional value such as "15.5" is kept as 15.5m.
                                Nomina.NumDiasPagados = Convert.ToDecimal(attribute.Value);
                                break;
                            case "fechainicialpago":
                                // Convert.ToDateTime also follows the current culture. A date-only
                                // value gives midnight of that day, and text it cannot recognise
                                // throws FormatException.
                                Nomina.FechaInicialPago = Convert.ToDateTime(attribute.Value);
                                break;
                            case "fechafinalpago":
                                Nomina.FechaFinalPago = Convert.ToDateTime(attribute.Value);
                                break;
                            case "fechapago":
                                Nomina.FechaPago = Convert.ToDateTime(attribute.Value);
                                break;
                        }
                    }

                    // GetElementsByTagName returns every descendant of the complement with this
                    // qualified name, in document order, not only the direct children. Each match
                    // builds a new EmisorEntity and assigns it to Nomina.Emisor, so when more than
                    // one Emisor element exists, the last one wins.
                    foreach (XmlElement emisor in complemento.GetElementsByTagName("nomina12:Emisor"))
                    {
                        if (emisor.Name == "nomina12:Emisor")
                        {
                            EmisorEntity Emisor = new EmisorEntity();
                            // Only curp, rfcpatronorigen and registropatronal are read at this
                            // level; every value is kept as a string with no conversion.
                            foreach (XmlAttribute attribute in emisor.Attributes)
                            {
                                switch (attribute.Name.ToLower())
                                {
                                    case "curp":
                                        Emisor.Curp = attribute.Value;
                                        break;
                                    case "rfcpatronorigen":
                                        Emisor.RfcPatronOrigen = attribute.Value;
                                        break;
                                    case "registropatronal":
                                        Emisor.RegistroPatronal = attribute.Value;
                                        break;
                                }
                            }

                            // The search is scoped to this Emisor element, so an EntidadSNCF that
                            // sits elsewhere in the complement is not picked up here.
                            foreach (XmlElement entidad in emisor.GetElementsByTagName("nomina12:EntidadSNCF"))
                            {
                                if (entidad.Name != "nomina12:EntidadSNCF")
                                    continue;

                                EntidadSNCFEntity EntidadSNCF = new EntidadSNCFEntity();
                                foreach (XmlAttribute attribute in entidad.Attributes)
                                {
                                    switch (attribute.Name.ToLower())
                                    {
                                        case "origenrecurso":
                                            EntidadSNCF.OrigenRecurso = attribute.Value;
                                            break;
                                        case "montorecursopropio":
                                            EntidadSNCF.MontoRecursoPropio = Convert.ToDecimal(attribute.Value);
                                            break;
                                    }
                                }
                                // The parsed values are copied one by one onto the object already
                                // held in Emisor.EntidadSNCF instead of replacing it. That
                                // property must therefore be non-null once EmisorEntity is
                                // constructed, or the NullReferenceException reaches the catch.
                                // With several EntidadSNCF elements, each one overwrites the
                                // previous values, and with none, the existing object is left as
                                // constructed.
                                Emisor.EntidadSNCF.OrigenRecurso = EntidadSNCF.OrigenRecurso;
                                Emisor.EntidadSNCF.MontoRecursoPropio = EntidadSNCF.MontoRecursoPropio;
                            }
                            // Nomina.Emisor is assigned after the nested EntidadSNCF values are
                            // filled in, so the Nomina never sees a half-built Emisor.
                            Nomina.Emisor = Emisor;
                        }
                    }
                    // Same pattern as Emisor: every descendant Receptor is parsed, and the last
                    // one replaces any earlier one on Nomina.Receptor.
                    foreach (XmlElement receptor in complemento.GetElementsByTagName("nomina12:Receptor"))
                    {
                        if (receptor.Name == "nomina12:Receptor")
                        {
                            ReceptorEntity Receptor = new ReceptorEntity();
                            foreach (XmlAttribute attribute in receptor.Attributes)
                            {
                                switch (attribute.Name.ToLower())
                                {
                                    case "curp":
                                        Receptor.Curp = attribute.Value;
                                        break;
                                    case "numseguridadsocial":
                                        Receptor.NumSeguridadSocial = attribute.Value;
                                        break;
                                    case "fechainiciorellaboral":
                                        // FechaInicioRelLaboral is the only date on the Receptor;
                                        // like the other dates, it is parsed with the current
                                        // culture.
                                        Receptor.FechaInicioRelLaboral = Convert.ToDateTime(attribute.Value);
                                        break;
                                    // The label contains ü, and lowercasing Antigüedad with
                                    // ToLower yields exactly this text. The value stays a raw
                                    // string, so any period format it holds is not interpreted
                                    // here.
                                    case "antigüedad":
                                        Receptor.Antigüedad = attribute.Value;
                                        break;
                                    case "tipocontrato":
                                        Receptor.TipoContrato = attribute.Value;
                                        break;
                                    case "sindicalizado":
                                        Receptor.Sindicalizado = attribute.Value;
                                        break;
                                    case "tipojornada":
                                        Receptor.TipoJornada = attribute.Value;
                                        break;
                                    case "tiporegimen":
                                        Receptor.TipoRegimen = attribute.Value;
                                        break;
                                    case "numempleado":
                                        Receptor.NumEmpleado = attribute.Value;
                                        break;
                                    case "departamento":
                                        Receptor.Departamento = attribute.Value;
                                        break;
                                    case "puesto":
                                        Receptor.Puesto = attribute.Value;
                                        break;
                                    case "riesgopuesto":
                                        Receptor.RiesgoPuesto = attribute.Value;
                                        break;
                                    case "periodicidadpago":
                                        Receptor.PeriodicidadPago = attribute.Value;
                                        break;
                                    case "banco":
                                        Receptor.Banco = attribute.Value;
                                        break;
                                    case "cuentabancaria":
                                        Receptor.CuentaBancaria = attribute.Value;
                                        break;
                                    // Unlike every other decimal in the method, these two salary
                                    // values are parsed with InvariantCulture. A period is
                                    // therefore always the decimal separator: "350.75" becomes
                                    // 350.75m whatever the thread culture is.
                                    case "salariobasecotapor":
                                        Receptor.SalarioBaseCotApor = Convert.ToDecimal(attribute.Value, System.Globalization.CultureInfo.InvariantCulture);
                                        break;
                                    case "salariodiariointegrado":
                                        Receptor.SalarioDiarioIntegrado = Convert.ToDecimal(attribute.Value, System.Globalization.CultureInfo.InvariantCulture);
                                        break;
                                    case "claveentfed":
                                        Receptor.ClaveEntFed = attribute.Value;
                                        break;
                                }
                            }

                            // A new list is made for each Receptor and assigned even when it stays
                            // empty. So whenever a Receptor element is present, SubContrataciones
                            // is an empty list rather than null.
                            List<SubContratacionEntity> SubcontratacionList = new List<SubContratacionEntity>();
                            foreach (XmlElement subcontratacion in receptor.GetElementsByTagName("nomina12:SubContratacion"))
                            {
                                if (subcontratacion.Name != "nomina12:SubContratacion")
                                    continue;

                                SubContratacionEntity Subcontratacion = new SubContratacionEntity();
                                foreach (XmlAttribute attribute in subcontratacion.Attributes)
                                {
                                    switch (attribute.Name.ToLower())
                                    {
                                        case "rfclabora":
                                            Subcontratacion.RfcLabora = attribute.Value;
                                            break;
                                        case "porcentajetiempo":
                                            // PorcentajeTiempo is stored as parsed; nothing checks
                                            // that it falls between 0 and 100 or that the
                                            // percentages of several SubContratacion entries add
                                            // up to anything.
                                            Subcontratacion.PorcentajeTiempo = Convert.ToDecimal(attribute.Value);
                                            break;
                                    }
                                }
                                SubcontratacionList.Add(Subcontratacion);
                            }
                            Receptor.SubContrataciones = SubcontratacionList;
                            Nomina.Receptor = Receptor;
                        }
                    }
                    // Each Percepciones element found replaces Nomina.Percepciones, so only the
                    // last one in document order survives.
                    foreach (XmlElement percepciones in complemento.GetElementsByTagName("nomina12:Percepciones"))
                    {
                        if (percepciones.Name == "nomina12:Percepciones")
                        {
                            PercepcionesEntity Percepciones = new PercepcionesEntity();
                            // The inner list is created before any children are read, so
                            // Percepciones.Percepciones is empty, not null, when no Percepcion
                            // element exists.
                            Percepciones.Percepciones = new List<PercepcionEntity>();
                            foreach (XmlAttribute attribute in percepciones.Attributes)
                            {
                                switch (attribute.Name.ToLower())
                                {
                                    case "totalsueldos":
                                        // The section totals are read from attributes as written;
                                        // the code does not recompute them from the individual
                                        // Percepcion amounts below.
                                        Percepciones.TotalSueldos = Convert.ToDecimal(attribute.Value);
                                        break;
                                    case "totalseparacionindemnizacion":
                                        Percepciones.TotalSeparacionIndemnizacion = Convert.ToDecimal(attribute.Value);
                                        break;
                                    case "totaljubilacionpensionretiro":
                                        Percepciones.TotalJubilacionPensionRetiro = Convert.ToDecimal(attribute.Value);
                                        break;
                                    case "totalgravado":
                                        Percepciones.TotalGravado = Convert.ToDecimal(attribute.Value);
                                        break;
                                    case "totalexento":
                                        Percepciones.TotalExento = Convert.ToDecimal(attribute.Value);
                                        break;
                                }
                            }
                            // The qualified name is matched whole, so the parent
                            // nomina12:Percepciones element itself is never returned by this
                            // search for nomina12:Percepcion.
                            foreach (XmlElement percep in percepciones.GetElementsByTagName("nomina12:Percepcion"))
                            {
                                if (percep.Name == "nomina12:Percepcion")
                                {
                                    PercepcionEntity Percepcion = new PercepcionEntity();
                                    // HorasExtra gets its own empty list for each Percepcion, so
                                    // the list is never null and is never shared between
                                    // perceptions.
                                    Percepcion.HorasExtra = new List<HorasExtraEntity>();
                                    foreach (XmlAttribute attribute in percep.Attributes)
                                    {
                                        switch (attribute.Name.ToLower())
                                        {
                                            case "tipopercepcion":
                                                Percepcion.TipoPercepcion = attribute.Value;
                                                break;
                                            case "clave":
                                                Percepcion.Clave = attribute.Value;
                                                break;
                                            case "concepto":
                                                Percepcion.Concepto = attribute.Value;
                                                break;
                                            case "importegravado":
                                                // ImporteGravado and ImporteExento are kept
                                                // separately as parsed; nothing adds them up or
                                                // compares them with the section totals.
                                                Percepcion.ImporteGravado = Convert.ToDecimal(attribute.Value);
                                                break;
                                            case "importeexento":
                                                Percepcion.ImporteExento = Convert.ToDecimal(attribute.Value);
                                                break;
                                        }
                                    }
                                    // The search is limited to this Percepcion. Only one
                                    // AccionesOTitulos object is kept, so the last match wins, and
                                    // the property is left unassigned when the element is absent.
                                    foreach (XmlElement acciones in percep.GetElementsByTagName("nomina12:AccionesOTitulos"))
                                    {
                                        if (acciones.Name == "nomina12:AccionesOTitulos")
                                        {
                                            AccionesOTitulosEntity AccionesOTitulos = new AccionesOTitulosEntity();
                                            foreach (XmlAttribute attribute in acciones.Attributes)
                                            {
                                                switch (attribute.Name.ToLower())
                                                {
                                                    case "valormercado":
                                                        AccionesOTitulos.ValorMercado = Convert.ToDecimal(attribute.Value);
                                                        break;
                                                    case "precioalotorgarse":
                                                        AccionesOTitulos.PrecioAlOtorgarse = Convert.ToDecimal(attribute.Value);
                                                        break;
                                                }
                                            }
                                            Percepcion.AccionesOTitulos = AccionesOTitulos;
                                        }
                                    }
                                    // Unlike AccionesOTitulos, every HorasExtra element is added
                                    // to the list, so several overtime entries under one
                                    // Percepcion are all kept.
                                    foreach (XmlElement hrextra in percep.GetElementsByTagName("nomina12:HorasExtra"))
                                    {
                                        if (hrextra.Name == "nomina12:HorasExtra")
                                        {
                                            HorasExtraEntity HoraExtra = new HorasExtraEntity();
                                            foreach (XmlAttribute attribute in hrextra.Attributes)
                                            {
                                                switch (attribute.Name.ToLower())
                                                {
                                                    case "dias":
                                                        // Convert.ToInt32 accepts only whole numbers. A
                                                        // value such as "2.5" throws FormatException and
                                                        // aborts the parse of the whole document.
                                                        HoraExtra.Dias = Convert.ToInt32(attribute.Value);
                                                        break;
                                                    case "tipohoras":
                                                        HoraExtra.TipoHoras = attribute.Value;
                                                        break;
                                                    case "horasextra":
                                                        HoraExtra.HorasExtra = Convert.ToInt32(attribute.Value);
                                                        break;
                                                    case "importepagado":
                                                        HoraExtra.ImportePagado = Convert.ToDecimal(attribute.Value);
                                                        break;
                                                }
                                            }
                                            Percepcion.HorasExtra.Add(HoraExtra);
                                        }
                                    }
                                    // The Percepcion is added only after its overtime and share
                                    // entries are attached, so the list holds complete objects.
                                    Percepciones.Percepciones.Add(Percepcion);
                                }
                            }
                            // The search runs over all descendants of Percepciones, so a
                            // JubilacionPensionRetiro element is found whether it is a direct
                            // child or nested deeper. A single object is kept, and the last match
                            // wins.
                            foreach (XmlElement jubilacion in percepciones.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                            {
                                if (jubilacion.Name == "nomina12:JubilacionPensionRetiro")
                                {
                                    JubilacionPensionRetiroEntity Jubilacion = new JubilacionPensionRetiroEntity();
                                    foreach (XmlAttribute attribute in jubilacion.Attributes)
                                    {
                                        switch (attribute.Name.ToLower())
                                        {
                                            case "totalunaexhibicion":
                                                Jubilacion.TotalUnaExhibicion = Convert.ToDecimal(attribute.Value);
                                                break;
                                            case "totalparcialidad":
                                                Jubilacion.TotalParcialidad = Convert.ToDecimal(attribute.Value);
                                                break;
                                            case "montodiario":
                                                Jubilacion.MontoDiario = Convert.ToDecimal(attribute.Value);
                                                break;
                                            case "ingresoacumulable":
                                                Jubilacion.IngresoAcumulable = Convert.ToDecimal(attribute.Value);
                                                break;
                                            case "ingresonoacumulable":
                                                Jubilacion.IngresoNoAcumulable = Convert.ToDecimal(attribute.Value);
                                                break;
                                        }
                                    }
                                    Percepciones.JubilacionPensionRetiro = Jubilacion;
                                }
                            }
                            // Same rule as JubilacionPensionRetiro: every descendant match is
                            // parsed, and the last one is the one stored on Percepciones.
                            foreach (XmlElement separacion in percepciones.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                            {
                                if (separacion.Name == "nomina12:SeparacionIndemnizacion")
                                {
                                    SeparacionIndemnizacionEntity Separacion = new SeparacionIndemnizacionEntity();
                                    foreach (XmlAttribute attribute in separacion.Attributes)
                                    {
                                        switch (attribute.Name.ToLower())
                                        {
                                            case "totalpagado":
                                                Separacion.TotalPagado = Convert.ToDecimal(attribute.Value);
                                                break;
                                            // The label contains ñ and matches the lowercased form
                                            // of NumAñosServicio. The value must be a whole
                                            // number, because it goes through Convert.ToInt32.
                                            case "numañosservicio":
                                                Separacion.NumAñosServicio = Convert.ToInt32(attribute.Value);
                                                break;
                                            case "ultimosueldomensord":
                                                Separacion.UltimoSueldoMensOrd = Convert.ToDecimal(attribute.Value);
                                                break;
                                            case "ingresoacumulable":
                                                Separacion.IngresoAcumulable = Convert.ToDecimal(attribute.Value);
                                                break;
                                            case "ingresonoacumulable":
                                                Separacion.IngresoNoAcumulable = Convert.ToDecimal(attribute.Value);
                                                break;
                                        }
                                    }
                                    Percepciones.SeparacionIndemnizacion = Separacion;
                                }
                            }
                            // If no Percepciones element exists, Nomina.Percepciones is never
                            // assigned, and whatever NominaEntity starts with is kept.
                            Nomina.Percepciones = Percepciones;
                        }
                    }
                    // Each Deducciones element found replaces Nomina.Deducciones; an absent
                    // element leaves that property unassigned.
                    foreach (XmlElement deducciones in complemento.GetElementsByTagName("nomina12:Deducciones"))
                    {
                        if (deducciones.Name == "nomina12:Deducciones")
                        {
                            DeduccionesEntity Deducciones = new DeduccionesEntity();
                            // The list is created before any children are read, so it is empty
                            // rather than null when the Deducciones element has no Deduccion
                            // children.
                            Deducciones.Deducciones = new List<DeduccionEntity>();
                            foreach (XmlAttribute attribute in deducciones.Attributes)
                            {
                                switch (attribute.Name.ToLower())
                                {
                                    case "totalotrasdeducciones":
                                        Deducciones.TotalOtrasDeducciones = Convert.ToDecimal(attribute.Value);
                                        break;
                                    case "totalimpuestosretenidos":
                                        Deducciones.TotalImpuestosRetenidos = Convert.ToDecimal(attribute.Value);
                                        break;
                                }
                            }
                            // Matching the whole qualified name keeps the parent
                            // nomina12:Deducciones element out of this search for
                            // nomina12:Deduccion.
                            foreach (XmlElement deduccion in deducciones.GetElementsByTagName("nomina12:Deduccion"))
                            {
                                if (deduccion.Name == "nomina12:Deduccion")
                                {
                                    DeduccionEntity Deduccion = new DeduccionEntity();
                                    foreach (XmlAttribute attribute in deduccion.Attributes)
                                    {
                                        switch (attribute.Name.ToLower())
                                        {
                                            case "tipodeduccion":
                                                Deduccion.TipoDeduccion = attribute.Value;
                                                break;
                                            case "clave":
                                                Deduccion.Clave = attribute.Value;
                                                break;
                                            case "concepto":
                                                Deduccion.Concepto = attribute.Value;
                                                break;
                                            case "importe":
                                                // Importe goes through the culture-dependent
                                                // Convert.ToDecimal; an empty Importe attribute
                                                // throws FormatException.
                                                Deduccion.Importe = Convert.ToDecimal(attribute.Value);
                                                break;
                                        }
                                    }
                                    Deducciones.Deducciones.Add(Deduccion);
                                }
                            }
                            Nomina.Deducciones = Deducciones;
                        }
                    }
                    // The OtroPago list is created only when an OtrosPagos element exists.
                    // Nomina.OtrosPagos is therefore assigned only in that case, and a second
                    // OtrosPagos element replaces the list instead of adding to it.
                    foreach (XmlElement otrosPagos in complemento.GetElementsByTagName("nomina12:OtrosPagos"))
                    {
                        if (otrosPagos.Name == "nomina12:OtrosPagos")
                        {
                            List<OtroPagoEntity> OtroPagoList = new List<OtroPagoEntity>();
                            foreach (XmlElement pago in otrosPagos.GetElementsByTagName("nomina12:OtroPago"))
                            {
                                if (pago.Name == "nomina12:OtroPago")
                                {
                                    OtroPagoEntity Pago = new OtroPagoEntity();
                                    foreach (XmlAttribute attribute in pago.Attributes)
                                    {
                                        switch (attribute.Name.ToLower())
                                        {
                                            case "tipootropago":
                                                Pago.TipoOtroPago = attribute.Value;
                                                break;
                                            case "clave":
                                                Pago.Clave = attribute.Value;
                                                break;
                                            case "concepto":
                                                Pago.Concepto = attribute.Value;
                                                break;
                                            case "importe":
                                                Pago.Importe = Convert.ToDecimal(attribute.Value);
                                                break;
                                        }
                                    }
                                    // The subsidy is searched only inside this OtroPago, so each
                                    // payment takes only its own subsidy element. If there are
                                    // several, the last one is kept.
                                    foreach (XmlElement SubsidioAlEmpleo in pago.GetElementsByTagName("nomina12:SubsidioAlEmpleo"))
                                    {
                                        if (SubsidioAlEmpleo.Name == "nomina12:SubsidioAlEmpleo")
                                        {
                                            SubsidioAlEmpleoEntity Subsidio = new SubsidioAlEmpleoEntity();
                                            foreach (XmlAttribute attribute in SubsidioAlEmpleo.Attributes)
                                            {
                                                switch (attribute.Name.ToLower())
                                                {
                                                    case "subsidiocausado":
                                                        Subsidio.SubsidioCausado = Convert.ToDecimal(attribute.Value);
                                                        break;
                                                }
                                            }
                                            Pago.SubsidioAlEmpleo = Subsidio;
                                        }
                                    }
                                    // Same single-object rule as SubsidioAlEmpleo: the last
                                    // CompensacionSaldosAFavor inside this OtroPago wins, and the
                                    // property is left unassigned when the element is absent.
                                    foreach (XmlElement compensacionSF in pago.GetElementsByTagName("nomina12:CompensacionSaldosAFavor"))
                                    {
                                        if (compensacionSF.Name == "nomina12:CompensacionSaldosAFavor")
                                        {
                                            CompensacionSaldosAFavorEntity CompensacionSF = new CompensacionSaldosAFavorEntity();
                                            foreach (XmlAttribute attribute in compensacionSF.Attributes)
                                            {
                                                switch (attribute.Name.ToLower())
                                                {
                                                    case "saldoafavor":
                                                        CompensacionSF.SaldoAFavor = Convert.ToDecimal(attribute.Value);
                                                        break;
                                                    // The label año contains ñ, and the value must be an
                                                    // integer for Convert.ToInt32. SaldoAFavor and
                                                    // RemanenteSalFav are read as decimals.
                                                    case "año":
                                                        CompensacionSF.Año = Convert.ToInt32(attribute.Value);
                                                        break;
                                                    case "remanentesalfav":
                                                        CompensacionSF.RemanenteSalFav = Convert.ToDecimal(attribute.Value);
                                                        break;
                                                }
                                            }
                                            Pago.CompensacionSaldosAFavor = CompensacionSF;
                                        }
                                    }
                                    // The payment is added only after its subsidy and balance
                                    // compensation are attached, so the list holds complete
                                    // objects.
                                    OtroPagoList.Add(Pago);
                                }
                            }
                            Nomina.OtrosPagos = OtroPagoList;
                        }
                    }
                    // Same pattern as OtrosPagos: the list exists and is assigned only when an
                    // Incapacidades element is present, and the last such element wins.
                    foreach (XmlElement incapacidades in complemento.GetElementsByTagName("nomina12:Incapacidades"))
                    {
                        if (incapacidades.Name == "nomina12:Incapacidades")
                        {
                            List<IncapacidadEntity> IncapacidadList = new List<IncapacidadEntity>();
                            foreach (XmlElement incapacidad in incapacidades.GetElementsByTagName("nomina12:Incapacidad"))
                            {
                                if (incapacidad.Name == "nomina12:Incapacidad")
                                {
                                    IncapacidadEntity Incapacidad = new IncapacidadEntity();
                                    foreach (XmlAttribute attribute in incapacidad.Attributes)
                                    {
                                        switch (attribute.Name.ToLower())
                                        {
                                            case "diasincapacidad":
                                                // DiasIncapacidad must be a whole number;
                                                // ImporteMonetario below goes through the
                                                // culture-dependent decimal parse.
                                                Incapacidad.DiasIncapacidad = Convert.ToInt32(attribute.Value);
                                                break;
                                            case "tipoincapacidad":
                                                Incapacidad.TipoIncapacidad = attribute.Value;
                                                break;
                                            case "importemonetario":
                                                Incapacidad.ImporteMonetario = Convert.ToDecimal(attribute.Value);
                                                break;
                                        }
                                    }
                                    IncapacidadList.Add(Incapacidad);
                                }
                            }
                            Nomina.Incapacidades = IncapacidadList;
                        }
                    }
                    // The Nomina is added only after all its sections are parsed, so a failure in
                    // any section stops the method before a partial entity enters the list.
                    Lst_Nomina12.Add(Nomina);
                }
                // The list follows the order of Comprobante.Complemento.Any. It is empty, not
                // null, when the collection has elements but none named nomina12:Nomina.
                return Lst_Nomina12;
            }
            catch (Exception ex)
            {
                // The new Exception keeps neither the original exception type nor an inner
                // exception. Its message is the original message, a newline, then the original
                // stack trace, so callers can only catch Exception and must read that text to find
                // the cause.
                throw new Exception(ex.Message + "\n" + ex.StackTrace);
            }
        }
    }
}
