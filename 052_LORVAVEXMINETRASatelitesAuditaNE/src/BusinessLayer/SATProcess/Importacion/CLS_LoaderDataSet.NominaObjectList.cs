/*
 * Turns the payroll complement of an already-read Comprobante into typed Nomina12 entity objects,
 * one entity for each matching element. One method walks the XmlElement list in
 * Comprobante.Complemento.Any and keeps only the elements named nomina12:Nomina. For each of these
 * it reads the element's own attributes, then searches its descendants for the issuer, receiver,
 * perceptions, deductions, other payments and incapacity sections. Every section follows the same
 * steps: create an entity, copy the known attributes through a switch on the lower-cased attribute
 * name, read the section's own child elements, then attach the result to its parent. Nothing is
 * kept between calls; the returned list is the only output.
 */
using CFDLib.Entities;
using CFDLib.Entities.Complementos;
using CFDLib.Entities.Complementos.Nomina12;
using CFDlibSerializer.Entities;
using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.TransportLayer;
using LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    // these names stand in two of the referenced namespaces: the one this file means
    using DeduccionEntity = CFDLib.Entities.Complementos.Nomina12.DeduccionEntity;
    using DeduccionesEntity = CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity;
    using EmisorEntity = CFDLib.Entities.Complementos.Nomina12.EmisorEntity;
    using IncapacidadEntity = CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity;
    using PercepcionEntity = CFDLib.Entities.Complementos.Nomina12.PercepcionEntity;
    using PercepcionesEntity = CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity;
    using ReceptorEntity = CFDLib.Entities.Complementos.Nomina12.ReceptorEntity;

    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Builds the result in a single pass over the complement list, so entries come out in
        /// document order. It returns null when the complement list is null or empty. It returns an
        /// empty list when the list has elements but none is a payroll element, so callers must
        /// handle both results. Conversion failures and any other exception raised inside are
        /// rethrown as a plain System.Exception by the catch block at the end.
        /// </summary>
        private List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> CreateNomina12Object_List(string FileName, Comprobante Comprobante)
        {
            try
            {
                // One entry is added for each nomina12:Nomina element. For example, a complement
                // holding two payroll elements and one element of another complement gives a list
                // of two, in the order the payroll elements appear.
                List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaListResponse = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();

                //Si no existe el complemento nomina, no tiene caso que continue. 
                if (Comprobante.Complemento.Any == null)
                {
                    // Returning null here, not the empty list just built, tells the caller the
                    // voucher carried no complement elements at all. An empty list is returned
                    // only when elements exist but none of them is a payroll element.
                    return null;
                }

                //Si no existe el complemento nomina, no tiene caso que continue. 
                if (Comprobante.Complemento.Any.Count == 0)
                {
                    // A list with zero entries takes the same null path as a missing list, so the
                    // caller cannot tell these two cases apart.
                    return null;
                }

                // The foreach treats each entry of the list as an XmlElement. Entries that belong
                // to other complements pass through this loop and are dropped by the name test
                // below.
                foreach (XmlElement node in Comprobante.Complemento.Any)
                {
                    // The test compares the qualified name, prefix included and case-sensitive.
                    // Only elements written with the nomina12 prefix are read; an element of the
                    // same namespace under a different prefix is skipped.
                    if (node.Name == "nomina12:Nomina")
                    {
                        // A new entity for each payroll element keeps the sections of one element
                        // out of the next. Any property whose attribute is missing from the XML
                        // keeps the entity's default value.
                        CFDLib.Entities.Complementos.Nomina12.NominaEntity nominaEntity = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();
                        foreach (XmlAttribute xmlAttribute in node.Attributes)
                        {
                            // Attribute names are lower-cased before matching, so
                            // TotalPercepciones and totalpercepciones reach the same case, and
                            // names not listed here are ignored. Convert.ToDecimal and
                            // Convert.ToDateTime are called with no format provider, so they read
                            // the text with the current thread culture. They throw FormatException
                            // on text they cannot read. For example, TotalPercepciones="1500.50"
                            // gives 1500.50m where that culture uses a dot as its decimal
                            // separator.
                            switch (xmlAttribute.Name.ToLower())
                            {
                                case "version":
                                    // Version and TipoNomina are copied as text with no
                                    // conversion, so these two cases cannot fail.
                                    nominaEntity.Version = xmlAttribute.Value; break;
                                case "tiponomina":
                                    nominaEntity.TipoNomina = xmlAttribute.Value; break;
                                case "totalpercepciones":
                                    nominaEntity.TotalPercepciones = Convert.ToDecimal(xmlAttribute.Value); break;
                                case "totaldeducciones":
                                    nominaEntity.TotalDeducciones = Convert.ToDecimal(xmlAttribute.Value); break;
                                case "totalotrospagos":
                                    nominaEntity.TotalOtrosPagos = Convert.ToDecimal(xmlAttribute.Value); break;
                                case "numdiaspagados":
                                    nominaEntity.NumDiasPagados = Convert.ToDecimal(xmlAttribute.Value); break;
                                case "fechainicialpago":
                                    // The three payment dates go through Convert.ToDateTime. A
                                    // value it cannot read throws, and the catch block then ends
                                    // the whole call, including any payroll elements not yet
                                    // processed.
                                    nominaEntity.FechaInicialPago = Convert.ToDateTime(xmlAttribute.Value); break;
                                case "fechafinalpago":
                                    nominaEntity.FechaFinalPago = Convert.ToDateTime(xmlAttribute.Value); break;
                                case "fechapago":
                                    nominaEntity.FechaPago = Convert.ToDateTime(xmlAttribute.Value); break;
                            }
                        }

                        // GetElementsByTagName searches every descendant of the payroll element,
                        // not only its direct children, and matches the exact qualified name. If
                        // more than one Emisor is found, each one in turn replaces the last on
                        // nominaEntity.Emisor, and the last one found is kept.
                        foreach (XmlElement xmlNode_Emisor in node.GetElementsByTagName("nomina12:Emisor"))
                        {
                            if (xmlNode_Emisor.Name == "nomina12:Emisor")
                            {
                                EmisorEntity emisorEntutu = new EmisorEntity();
                                // The issuer's three known attributes are stored as text, so
                                // reading them cannot throw. An Emisor with none of them still
                                // produces an entity with default values.
                                foreach (XmlAttribute xmlAttribute in xmlNode_Emisor.Attributes)
                                {
                                    switch (xmlAttribute.Name.ToLower())
                                    {
                                        case "curp":
                                            emisorEntutu.Curp = xmlAttribute.Value; break;
                                        case "rfcpatronorigen":
                                            emisorEntutu.RfcPatronOrigen = xmlAttribute.Value; break;
                                        case "registropatronal":
                                            emisorEntutu.RegistroPatronal = xmlAttribute.Value; break;
                                    }
                                }

                                // The search starts at this Emisor element, so only EntidadSNCF
                                // data nested inside the issuer is read.
                                foreach (XmlElement xmlNode_EntidadSNCF in xmlNode_Emisor.GetElementsByTagName("nomina12:EntidadSNCF"))
                                {
                                    if (xmlNode_EntidadSNCF.Name == "nomina12:EntidadSNCF")
                                    {
                                        EntidadSNCFEntity entidadSNCFEntity = new EntidadSNCFEntity();
                                        foreach (XmlAttribute xmlAttribute in xmlNode_EntidadSNCF.Attributes)
                                        {
                                            switch (xmlAttribute.Name.ToLower())
                                            {
                                                case "origenrecurso":
                                                    entidadSNCFEntity.OrigenRecurso = xmlAttribute.Value; break;
                                                case "montorecursopropio":
                                                    // MontoRecursoPropio is the only converted value in
                                                    // this section, and it uses the current thread
                                                    // culture like the other unqualified Convert calls.
                                                    entidadSNCFEntity.MontoRecursoPropio = Convert.ToDecimal(xmlAttribute.Value); break;
                                            }
                                        }
                                        // The two values are copied into the object already held
                                        // by emisorEntutu.EntidadSNCF rather than replacing it
                                        // with entidadSNCFEntity, so this step relies on
                                        // EmisorEntity supplying a non-null EntidadSNCF. With
                                        // several EntidadSNCF elements, the last one's values
                                        // remain, and a missing MontoRecursoPropio in that last
                                        // element copies its default over an earlier value.
                                        emisorEntutu.EntidadSNCF.OrigenRecurso = entidadSNCFEntity.OrigenRecurso;
                                        emisorEntutu.EntidadSNCF.MontoRecursoPropio = entidadSNCFEntity.MontoRecursoPropio;
                                    }
                                }

                                // The issuer is attached only after its SNCF data is filled, so
                                // the entity stored on the payroll object is already complete.
                                nominaEntity.Emisor = emisorEntutu;
                            }
                        }

                        // The receiver is found the same way as the issuer: the search covers all
                        // descendants, and when several match, the last one read stays on
                        // nominaEntity.Receptor.
                        foreach (XmlElement xmlNode_Receptor in node.GetElementsByTagName("nomina12:Receptor"))
                        {
                            if (xmlNode_Receptor.Name == "nomina12:Receptor")
                            {
                                ReceptorEntity receptorEntity = new ReceptorEntity();
                                // Most receiver fields are copied as text. Only
                                // FechaInicioRelLaboral is converted to a date, and only the two
                                // salary fields are converted to decimals, so those three are the
                                // only ones here that can throw.
                                foreach (XmlAttribute xmlAttribute in xmlNode_Receptor.Attributes)
                                {
                                    switch (xmlAttribute.Name.ToLower())
                                    {
                                        case "curp":
                                            receptorEntity.Curp = xmlAttribute.Value; break;
                                        case "numseguridadsocial":
                                            receptorEntity.NumSeguridadSocial = xmlAttribute.Value; break;
                                        case "fechainiciorellaboral":
                                            receptorEntity.FechaInicioRelLaboral = Convert.ToDateTime(xmlAttribute.Value); break;
                                        // Lower-casing keeps the ü, so this case matches an
                                        // attribute spelled Antigüedad. A name written without the
                                        // diaeresis falls through the switch and is ignored.
                                        case "antigüedad":
                                            receptorEntity.Antigüedad = xmlAttribute.Value; break;
                                        case "tipocontrato":
                                            receptorEntity.TipoContrato = xmlAttribute.Value; break;
                                        case "sindicalizado":
                                            receptorEntity.Sindicalizado = xmlAttribute.Value; break;
                                        case "tipojornada":
                                            receptorEntity.TipoJornada = xmlAttribute.Value; break;
                                        case "tiporegimen":
                                            receptorEntity.TipoRegimen = xmlAttribute.Value; break;
                                        case "numempleado":
                                            receptorEntity.NumEmpleado = xmlAttribute.Value; break;
                                        case "departamento":
                                            receptorEntity.Departamento = xmlAttribute.Value; break;
                                        case "puesto":
                                            receptorEntity.Puesto = xmlAttribute.Value; break;
                                        case "riesgopuesto":
                                            receptorEntity.RiesgoPuesto = xmlAttribute.Value; break;
                                        case "periodicidadpago":
                                            receptorEntity.PeriodicidadPago = xmlAttribute.Value; break;
                                        case "banco":
                                            receptorEntity.Banco = xmlAttribute.Value; break;
                                        case "cuentabancaria":
                                            receptorEntity.CuentaBancaria = xmlAttribute.Value; break;
                                        // Salary values are parsed with the invariant culture,
                                        // as the XML writes them.
                                        case "salariobasecotapor":
                                            receptorEntity.SalarioBaseCotApor = Convert.ToDecimal(xmlAttribute.Value, System.Globalization.CultureInfo.InvariantCulture); break;
                                        case "salariodiariointegrado":
                                            // With the invariant culture, a dot is always the
                                            // decimal separator. For example,
                                            // SalarioDiarioIntegrado="350.75" gives 350.75m
                                            // whatever culture the thread runs under, whereas the
                                            // other amounts in this method depend on that culture.
                                            receptorEntity.SalarioDiarioIntegrado = Convert.ToDecimal(xmlAttribute.Value, System.Globalization.CultureInfo.InvariantCulture); break;
                                        case "claveentfed":
                                            receptorEntity.ClaveEntFed = xmlAttribute.Value; break;
                                    }
                                }

                                { // Busca los elementos hijo de SubContratacion

                                    // A new list is created for every Receptor. SubContrataciones
                                    // is therefore set to an empty list, not left unset, when the
                                    // receiver has no subcontracting entries, and entries keep
                                    // document order.
                                    List<SubContratacionEntity> subContratacions = new List<SubContratacionEntity>();
                                    foreach (XmlElement xmlNode_SubContratacion in xmlNode_Receptor.GetElementsByTagName("nomina12:SubContratacion"))
                                    {
                                        if (xmlNode_SubContratacion.Name == "nomina12:SubContratacion")
                                        {
                                            SubContratacionEntity subContratacionEntity = new SubContratacionEntity();
                                            foreach (XmlAttribute xmlAttribute in xmlNode_SubContratacion.Attributes)
                                            {
                                                switch (xmlAttribute.Name.ToLower())
                                                {
                                                    case "rfclabora":
                                                        subContratacionEntity.RfcLabora = xmlAttribute.Value; break;
                                                    case "porcentajetiempo":
                                                        // PorcentajeTiempo is read as a decimal with the
                                                        // current culture. RfcLabora stays as text.
                                                        subContratacionEntity.PorcentajeTiempo = Convert.ToDecimal(xmlAttribute.Value); break;
                                                }
                                            }
                                            subContratacions.Add(subContratacionEntity);
                                        }
                                    }
                                    receptorEntity.SubContrataciones = subContratacions;

                                    // The receiver is attached inside this block, after its
                                    // subcontracting list is stored, once for each Receptor
                                    // element found. Because of that order, the entity kept always
                                    // carries its own SubContrataciones list.
                                    nominaEntity.Receptor = receptorEntity;
                                }
                            }
                        }

                        // The Percepciones section uses a wrapper entity with totals and an item
                        // list. Like the other sections, the search covers all descendants, and
                        // the last match is kept.
                        foreach (XmlElement xmlNode_Percepciones in node.GetElementsByTagName("nomina12:Percepciones"))
                        {
                            if (xmlNode_Percepciones.Name == "nomina12:Percepciones")
                            {
                                PercepcionesEntity percepcionesEntity = new PercepcionesEntity();
                                // The item list is created before any items are added, so
                                // Percepciones is an empty list rather than null when the section
                                // has no Percepcion children.
                                percepcionesEntity.Percepciones = new List<PercepcionEntity>();
                                foreach (XmlAttribute xmlAttribute in xmlNode_Percepciones.Attributes)
                                {
                                    switch (xmlAttribute.Name.ToLower())
                                    {
                                        case "totalsueldos":
                                            percepcionesEntity.TotalSueldos = Convert.ToDecimal(xmlAttribute.Value); break;
                                        case "totalseparacionindemnizacion":
                                            percepcionesEntity.TotalSeparacionIndemnizacion = Convert.ToDecimal(xmlAttribute.Value); break;
                                        case "totaljubilacionpensionretiro":
                                            percepcionesEntity.TotalJubilacionPensionRetiro = Convert.ToDecimal(xmlAttribute.Value); break;
                                        case "totalgravado":
                                            percepcionesEntity.TotalGravado = Convert.ToDecimal(xmlAttribute.Value); break;
                                        case "totalexento":
                                            percepcionesEntity.TotalExento = Convert.ToDecimal(xmlAttribute.Value); break;
                                    }
                                }

                                // The search starts at this Percepciones element, so items from
                                // other sections cannot be picked up. Each Percepcion is appended
                                // in document order.
                                foreach (XmlElement xmlNode_Percepcion in xmlNode_Percepciones.GetElementsByTagName("nomina12:Percepcion"))
                                {
                                    if (xmlNode_Percepcion.Name == "nomina12:Percepcion")
                                    {
                                        PercepcionEntity percepcionEntity = new PercepcionEntity();
                                        // Each perception gets its own empty overtime list first,
                                        // so the Add calls below always have a list to append to.
                                        percepcionEntity.HorasExtra = new List<HorasExtraEntity>();
                                        foreach (XmlAttribute xmlAttribute in xmlNode_Percepcion.Attributes)
                                        {
                                            switch (xmlAttribute.Name.ToLower())
                                            {
                                                case "tipopercepcion":
                                                    percepcionEntity.TipoPercepcion = xmlAttribute.Value; break;
                                                case "clave":
                                                    percepcionEntity.Clave = xmlAttribute.Value; break;
                                                case "concepto":
                                                    percepcionEntity.Concepto = xmlAttribute.Value; break;
                                                case "importegravado":
                                                    percepcionEntity.ImporteGravado = Convert.ToDecimal(xmlAttribute.Value); break;
                                                case "importeexento":
                                                    percepcionEntity.ImporteExento = Convert.ToDecimal(xmlAttribute.Value); break;
                                            }
                                        }

                                        // AccionesOTitulos is searched only under the current
                                        // Percepcion, so stock data is stored on the perception
                                        // that contains it. This is a single object, not a list,
                                        // so a second one replaces the first.
                                        foreach (XmlElement xmlNode_AccionesOTitulos in xmlNode_Percepcion.GetElementsByTagName("nomina12:AccionesOTitulos"))
                                        {
                                            if (xmlNode_AccionesOTitulos.Name == "nomina12:AccionesOTitulos")
                                            {
                                                AccionesOTitulosEntity accionesOTitulosEntity = new AccionesOTitulosEntity();
                                                foreach (XmlAttribute xmlAttribute in xmlNode_AccionesOTitulos.Attributes)
                                                {
                                                    switch (xmlAttribute.Name.ToLower())
                                                    {
                                                        case "valormercado":
                                                            accionesOTitulosEntity.ValorMercado = Convert.ToDecimal(xmlAttribute.Value); break;
                                                        case "precioalotorgarse":
                                                            accionesOTitulosEntity.PrecioAlOtorgarse = Convert.ToDecimal(xmlAttribute.Value); break;
                                                    }
                                                }

                                                percepcionEntity.AccionesOTitulos = accionesOTitulosEntity;
                                            }
                                        }

                                        // Unlike AccionesOTitulos, HorasExtra entries build up in
                                        // a list. Dias and HorasExtra go through Convert.ToInt32,
                                        // which accepts whole numbers only: Dias="2" and
                                        // HorasExtra="6" give 2 and 6, while "6.5" throws
                                        // FormatException and the catch block ends the whole call.
                                        foreach (XmlElement xmlNode_HorasExtra in xmlNode_Percepcion.GetElementsByTagName("nomina12:HorasExtra"))
                                        {
                                            if (xmlNode_HorasExtra.Name == "nomina12:HorasExtra")
                                            {
                                                HorasExtraEntity horasExtraEntity = new HorasExtraEntity();
                                                foreach (XmlAttribute xmlAttribute in xmlNode_HorasExtra.Attributes)
                                                {
                                                    switch (xmlAttribute.Name.ToLower())
                                                    {
                                                        case "dias":
                                                            horasExtraEntity.Dias = Convert.ToInt32(xmlAttribute.Value); break;
                                                        case "tipohoras":
                                                            horasExtraEntity.TipoHoras = xmlAttribute.Value; break;
                                                        case "horasextra":
                                                            horasExtraEntity.HorasExtra = Convert.ToInt32(xmlAttribute.Value); break;
                                                        case "importepagado":
                                                            horasExtraEntity.ImportePagado = Convert.ToDecimal(xmlAttribute.Value); break;
                                                    }
                                                }

                                                percepcionEntity.HorasExtra.Add(horasExtraEntity);
                                            }
                                        }

                                        // The perception is added only after its stock and
                                        // overtime children are attached, so each list entry is
                                        // complete when it is stored.
                                        percepcionesEntity.Percepciones.Add(percepcionEntity);
                                    }
                                }

                                // JubilacionPensionRetiro and SeparacionIndemnizacion are each a
                                // single object on the Percepciones entity, and each keeps its
                                // default when the XML lacks it. Both use the attribute names
                                // ingresoacumulable and ingresonoacumulable, and each switch
                                // writes them only to its own entity.
                                foreach (XmlElement xmlNode_JubilacionPensionRetiro in xmlNode_Percepciones.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                                {
                                    if (xmlNode_JubilacionPensionRetiro.Name == "nomina12:JubilacionPensionRetiro")
                                    {
                                        JubilacionPensionRetiroEntity jubilacionPensionRetiroEntity = new JubilacionPensionRetiroEntity();

                                        foreach (XmlAttribute xmlAttribute in xmlNode_JubilacionPensionRetiro.Attributes)
                                        {
                                            switch (xmlAttribute.Name.ToLower())
                                            {
                                                case "totalunaexhibicion":
                                                    jubilacionPensionRetiroEntity.TotalUnaExhibicion = Convert.ToDecimal(xmlAttribute.Value); break;
                                                case "totalparcialidad":
                                                    jubilacionPensionRetiroEntity.TotalParcialidad = Convert.ToDecimal(xmlAttribute.Value); break;
                                                case "montodiario":
                                                    jubilacionPensionRetiroEntity.MontoDiario = Convert.ToDecimal(xmlAttribute.Value); break;
                                                case "ingresoacumulable":
                                                    jubilacionPensionRetiroEntity.IngresoAcumulable = Convert.ToDecimal(xmlAttribute.Value); break;
                                                case "ingresonoacumulable":
                                                    jubilacionPensionRetiroEntity.IngresoNoAcumulable = Convert.ToDecimal(xmlAttribute.Value); break;
                                            }
                                        }

                                        percepcionesEntity.JubilacionPensionRetiro = jubilacionPensionRetiroEntity;
                                    }
                                }

                                foreach (XmlElement xmlNode_SeparacionIndemnizacion in xmlNode_Percepciones.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                                {
                                    if (xmlNode_SeparacionIndemnizacion.Name == "nomina12:SeparacionIndemnizacion")
                                    {
                                        SeparacionIndemnizacionEntity separacionIndemnizacionEntity = new SeparacionIndemnizacionEntity();

                                        foreach (XmlAttribute xmlAttribute in xmlNode_SeparacionIndemnizacion.Attributes)
                                        {
                                            switch (xmlAttribute.Name.ToLower())
                                            {
                                                case "totalpagado":
                                                    separacionIndemnizacionEntity.TotalPagado = Convert.ToDecimal(xmlAttribute.Value); break;
                                                // Lower-casing keeps the ñ, so this case matches
                                                // NumAñosServicio. The value goes through
                                                // Convert.ToInt32, so a fractional number of years
                                                // throws.
                                                case "numañosservicio":
                                                    separacionIndemnizacionEntity.NumAñosServicio = Convert.ToInt32(xmlAttribute.Value); break;
                                                case "ultimosueldomensord":
                                                    separacionIndemnizacionEntity.UltimoSueldoMensOrd = Convert.ToDecimal(xmlAttribute.Value); break;
                                                case "ingresoacumulable":
                                                    separacionIndemnizacionEntity.IngresoAcumulable = Convert.ToDecimal(xmlAttribute.Value); break;
                                                case "ingresonoacumulable":
                                                    separacionIndemnizacionEntity.IngresoNoAcumulable = Convert.ToDecimal(xmlAttribute.Value); break;
                                            }
                                        }

                                        percepcionesEntity.SeparacionIndemnizacion = separacionIndemnizacionEntity;
                                    }
                                }

                                // Percepciones is attached only after its totals, its items and
                                // both single sub-sections have been read.
                                nominaEntity.Percepciones = percepcionesEntity;
                            }
                        }

                        foreach (XmlElement xmlNode_Deducciones in node.GetElementsByTagName("nomina12:Deducciones"))
                        {
                            if (xmlNode_Deducciones.Name == "nomina12:Deducciones")
                            {
                                // Like Percepciones, the deductions use a wrapper entity. Its item
                                // list is created up front, so it is empty rather than null when
                                // there are no Deduccion children.
                                DeduccionesEntity deduccionesEntity = new DeduccionesEntity();
                                deduccionesEntity.Deducciones = new List<DeduccionEntity>();

                                foreach (XmlAttribute xmlAttribute in xmlNode_Deducciones.Attributes)
                                {
                                    switch (xmlAttribute.Name.ToLower())
                                    {
                                        case "totalotrasdeducciones":
                                            deduccionesEntity.TotalOtrasDeducciones = Convert.ToDecimal(xmlAttribute.Value); break;
                                        case "totalimpuestosretenidos":
                                            deduccionesEntity.TotalImpuestosRetenidos = Convert.ToDecimal(xmlAttribute.Value); break;
                                    }
                                }

                                // The search starts at this Deducciones element, and each
                                // deduction is appended in document order. Only Importe is
                                // converted; the other three fields stay as text.
                                foreach (XmlElement xmlNode_Deduccion in xmlNode_Deducciones.GetElementsByTagName("nomina12:Deduccion"))
                                {
                                    if (xmlNode_Deduccion.Name == "nomina12:Deduccion")
                                    {
                                        DeduccionEntity deduccionEntity = new DeduccionEntity();

                                        foreach (XmlAttribute xmlAttribute in xmlNode_Deduccion.Attributes)
                                        {
                                            switch (xmlAttribute.Name.ToLower())
                                            {
                                                case "tipodeduccion":
                                                    deduccionEntity.TipoDeduccion = xmlAttribute.Value; break;
                                                case "clave":
                                                    deduccionEntity.Clave = xmlAttribute.Value; break;
                                                case "concepto":
                                                    deduccionEntity.Concepto = xmlAttribute.Value; break;
                                                case "importe":
                                                    deduccionEntity.Importe = Convert.ToDecimal(xmlAttribute.Value); break;
                                            }
                                        }

                                        deduccionesEntity.Deducciones.Add(deduccionEntity);
                                    }
                                }

                                nominaEntity.Deducciones = deduccionesEntity;
                            }
                        }

                        // OtrosPagos has no wrapper entity here: the section is stored as a bare
                        // list of OtroPago items on nominaEntity.OtrosPagos. With several
                        // OtrosPagos elements, the last list replaces the earlier ones.
                        foreach (XmlElement xmlNode_OtrosPagos in node.GetElementsByTagName("nomina12:OtrosPagos"))
                        {
                            if (xmlNode_OtrosPagos.Name == "nomina12:OtrosPagos")
                            {
                                /// INICIO DE LA LISTA
                                List<OtroPagoEntity> otroPagoEntities = new List<OtroPagoEntity>();
                                foreach (XmlElement xmlNode_OtroPago in xmlNode_OtrosPagos.GetElementsByTagName("nomina12:OtroPago"))
                                {
                                    if (xmlNode_OtroPago.Name == "nomina12:OtroPago")
                                    {
                                        OtroPagoEntity otroPagoEntity = new OtroPagoEntity();
                                        foreach (XmlAttribute xmlAttribute in xmlNode_OtroPago.Attributes)
                                        {
                                            switch (xmlAttribute.Name.ToLower())
                                            {
                                                case "tipootropago":
                                                    otroPagoEntity.TipoOtroPago = xmlAttribute.Value; break;
                                                case "clave":
                                                    otroPagoEntity.Clave = xmlAttribute.Value; break;
                                                case "concepto":
                                                    otroPagoEntity.Concepto = xmlAttribute.Value; break;
                                                case "importe":
                                                    otroPagoEntity.Importe = Convert.ToDecimal(xmlAttribute.Value); break;
                                            }
                                        }

                                        // SubsidioAlEmpleo is searched only under the current
                                        // OtroPago. Its one known attribute is matched by a single
                                        // comparison instead of a switch, and any other attribute
                                        // is ignored.
                                        foreach (XmlElement xmlNode_SubsidioAlEmpleo in xmlNode_OtroPago.GetElementsByTagName("nomina12:SubsidioAlEmpleo"))
                                        {
                                            if (xmlNode_SubsidioAlEmpleo.Name == "nomina12:SubsidioAlEmpleo")
                                            {
                                                SubsidioAlEmpleoEntity subsidioAlEmpleoEntity = new SubsidioAlEmpleoEntity();
                                                foreach (XmlAttribute xmlAttribute in xmlNode_SubsidioAlEmpleo.Attributes)
                                                {
                                                    if (xmlAttribute.Name.ToLower() == "subsidiocausado")
                                                    {
                                                        subsidioAlEmpleoEntity.SubsidioCausado = Convert.ToDecimal(xmlAttribute.Value);
                                                    }
                                                }

                                                otroPagoEntity.SubsidioAlEmpleo = subsidioAlEmpleoEntity;
                                            }
                                        }

                                        // CompensacionSaldosAFavor is read only from inside the
                                        // current OtroPago. Lower-casing keeps the ñ, so the case
                                        // for año matches Año. That value goes through
                                        // Convert.ToInt32, so it must be a whole number.
                                        foreach (XmlElement xmlNode_CompensacionSaldosAFavor in xmlNode_OtroPago.GetElementsByTagName("nomina12:CompensacionSaldosAFavor"))
                                        {
                                            if (xmlNode_CompensacionSaldosAFavor.Name == "nomina12:CompensacionSaldosAFavor")
                                            {
                                                CompensacionSaldosAFavorEntity compensacionSaldosAFavorEntity = new CompensacionSaldosAFavorEntity();

                                                foreach (XmlAttribute xmlAttribute in xmlNode_CompensacionSaldosAFavor.Attributes)
                                                {
                                                    switch (xmlAttribute.Name.ToLower())
                                                    {
                                                        case "saldoafavor":
                                                            compensacionSaldosAFavorEntity.SaldoAFavor = Convert.ToDecimal(xmlAttribute.Value); break;
                                                        case "año":
                                                            compensacionSaldosAFavorEntity.Año = Convert.ToInt32(xmlAttribute.Value); break;
                                                        case "remanentesalfav":
                                                            compensacionSaldosAFavorEntity.RemanenteSalFav = Convert.ToDecimal(xmlAttribute.Value); break;
                                                    }
                                                }

                                                otroPagoEntity.CompensacionSaldosAFavor = compensacionSaldosAFavorEntity;
                                            }
                                        }

                                        // Each other-payment is added after its optional subsidy
                                        // and compensation objects are attached. Either object
                                        // keeps its default when the XML lacks that child.
                                        otroPagoEntities.Add(otroPagoEntity);
                                    }
                                }

                                nominaEntity.OtrosPagos = otroPagoEntities;
                            }
                        }

                        foreach (XmlElement xmlNode_Incapacidades in node.GetElementsByTagName("nomina12:Incapacidades"))
                        {
                            if (xmlNode_Incapacidades.Name == "nomina12:Incapacidades")
                            {
                                // A new list is created for each Incapacidades element, so the
                                // property is an empty list when the section has no Incapacidad
                                // children. DiasIncapacidad below goes through Convert.ToInt32 and
                                // must be a whole number.
                                List<IncapacidadEntity> incapacidadEntities = new List<IncapacidadEntity>();
                                foreach (XmlElement xmlNode_Incapacidad in xmlNode_Incapacidades.GetElementsByTagName("nomina12:Incapacidad"))
                                {
                                    if (xmlNode_Incapacidad.Name == "nomina12:Incapacidad")
                                    {
                                        IncapacidadEntity incapacidadEntity = new IncapacidadEntity();
                                        foreach (XmlAttribute xmlAttribute in xmlNode_Incapacidad.Attributes)
                                        {
                                            switch (xmlAttribute.Name.ToLower())
                                            {
                                                case "diasincapacidad":
                                                    incapacidadEntity.DiasIncapacidad = Convert.ToInt32(xmlAttribute.Value); break;
                                                case "tipoincapacidad":
                                                    incapacidadEntity.TipoIncapacidad = xmlAttribute.Value; break;
                                                case "importemonetario":
                                                    incapacidadEntity.ImporteMonetario = Convert.ToDecimal(xmlAttribute.Value); break;
                                            }
                                        }
                                        incapacidadEntities.Add(incapacidadEntity);
                                    }
                                }

                                // With several Incapacidades elements, each list replaces the one
                                // before, and only the last is kept.
                                nominaEntity.Incapacidades = incapacidadEntities;
                            }

                        }
                        // The entity is added even when none of the sections were found, so a bare
                        // payroll element still gives an entry that holds only its own attributes.
                        nominaListResponse.Add(nominaEntity);

                    }
                }

                return nominaListResponse;
            }
            catch (Exception ex)
            {
                // Any failure, such as a FormatException from a conversion or an unreadable date,
                // is replaced by a plain System.Exception. Its message joins the original message
                // and stack trace with a newline. The original exception is not passed as
                // InnerException, so callers can catch only Exception and read its text.
                throw new Exception(ex.Message + "\n" + ex.StackTrace);
            }
        }
    }

}
