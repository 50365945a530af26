/*
 * Builds payroll entity objects from a CFDI XML file on disk by loading it into a
 * System.Data.DataSet. The DataSet's schema inference turns element names into tables and
 * attributes into string columns. CreateNominaObject walks the inferred tables in a fixed order:
 * the Nomina header first, then Deducciones/Deduccion, HorasExtras/HorasExtra,
 * Incapacidades/Incapacidad and Percepciones/Percepcion. For each one it copies and parses only
 * the attributes whose columns exist. The CFDI 3.3 method only loads the DataSet and passes it,
 * with the parsed Comprobante, to its DataSet overload. Both methods rethrow every failure inside
 * their try blocks as a plain System.Exception that carries the original message and stack trace
 * text.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Returns a filled NominaEntity, or throws when the path is null or empty, when the file
        /// cannot be read as XML, or when there is no Nomina table with at least one row. The other
        /// sections are optional, and a missing table leaves the matching property as the
        /// NominaEntity constructor left it. Only row 0 of the Nomina, Deducciones and Percepciones
        /// tables is read. The detail loops take every row of their table with no filtering by
        /// parent, so a file with several Nomina elements would merge all their detail rows into
        /// one entity.
        /// </summary>
        private CFDLib.Entities.NominaEntity CreateNominaObject(string FileName)
        {
            try
            {
                var nominaentity = new CFDLib.Entities.NominaEntity();
                if (!string.IsNullOrEmpty(FileName))
                {
                    var XMLDataSet = new System.Data.DataSet();
                    // ReadXml infers the schema from the document: elements with attributes or
                    // child elements become tables named after the element, and nested elements
                    // are linked through generated id columns that this method never reads. A
                    // missing file or malformed XML throws here, and the catch below wraps the
                    // error.
                    XMLDataSet.ReadXml(FileName);
                    if ((XMLDataSet != null))
                    {
                        //revisar si existe el nodo Nomina
                        if (XMLDataSet.Tables.Contains("Nomina"))
                        {
                            // A Nomina table with zero rows is treated like a missing Nomina table
                            // and throws the same message.
                            if (XMLDataSet.Tables["Nomina"].Rows.Count > 0)
                            {
                                // Each attribute is copied only when its column exists, and a
                                // column exists if any Nomina element in the file carries that
                                // attribute. When the column exists but row 0 lacks the attribute,
                                // the cell is DBNull and ToString gives an empty string. String
                                // properties then become empty, and the numeric and date Parse
                                // calls throw FormatException.
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("Antiguedad")))
                                    nominaentity.Antiguedad  = int.Parse(XMLDataSet.Tables["Nomina"].Rows[0]["Antiguedad"].ToString());
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("Banco")))
                                    nominaentity.Banco = XMLDataSet.Tables["Nomina"].Rows[0]["Banco"].ToString() ;
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("Clabe")))
                                    nominaentity.Clabe = XMLDataSet.Tables["Nomina"].Rows[0]["Clabe"].ToString();
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("Curp")))
                                    nominaentity.Curp  = XMLDataSet.Tables["Nomina"].Rows[0]["Curp"].ToString();
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("Departamento")))
                                    nominaentity.Departamento  = XMLDataSet.Tables["Nomina"].Rows[0]["Departamento"].ToString();
                                // DateTime.Parse uses the current culture, so an ISO yyyy-MM-dd
                                // value parses under common cultures, but a day/month ordering is
                                // read according to the machine's culture settings.
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("FechaFinalPago")))
                                    nominaentity.FechaFinalPago =  DateTime.Parse(XMLDataSet.Tables["Nomina"].Rows[0]["FechaFinalPago"].ToString());
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("FechaInicialPago")))
                                    nominaentity.FechaInicialPago = DateTime.Parse(XMLDataSet.Tables["Nomina"].Rows[0]["FechaInicialPago"].ToString());
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("FechaInicioRelLaboral")))
                                    nominaentity.FechaInicioRelLaboral =  DateTime.Parse(XMLDataSet.Tables["Nomina"].Rows[0]["FechaInicioRelLaboral"].ToString());
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("FechaPago")))
                                    nominaentity.FechaPago = DateTime.Parse(XMLDataSet.Tables["Nomina"].Rows[0]["FechaPago"].ToString());
                                // Decimal.Parse also follows the current culture: with a period as
                                // decimal separator, 15.5 becomes 15.5m, but under a culture that
                                // uses a period as the group separator the same text is read as
                                // 155.
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("NumDiasPagados")))
                                    nominaentity.NumDiasPagados = Decimal.Parse(XMLDataSet.Tables["Nomina"].Rows[0]["NumDiasPagados"].ToString());
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("NumEmpleado")))
                                    nominaentity.NumEmpleado =  XMLDataSet.Tables["Nomina"].Rows[0]["NumEmpleado"].ToString();
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("NumSeguridadSocial")))
                                    nominaentity.NumSeguridadSocial = XMLDataSet.Tables["Nomina"].Rows[0]["NumSeguridadSocial"].ToString();
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("PeriodicidadPago")))
                                    nominaentity.PeriodicidadPago = XMLDataSet.Tables["Nomina"].Rows[0]["PeriodicidadPago"].ToString();
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("Puesto")))
                                    nominaentity.Puesto = XMLDataSet.Tables["Nomina"].Rows[0]["Puesto"].ToString();
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("RegistroPatronal")))
                                    nominaentity.RegistroPatronal =  XMLDataSet.Tables["Nomina"].Rows[0]["RegistroPatronal"].ToString();
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("RiesgoPuesto")))
                                    nominaentity.RiesgoPuesto =  XMLDataSet.Tables["Nomina"].Rows[0]["RiesgoPuesto"].ToString();
                                // The property and the attribute looked up are both spelled
                                // SalarioBaseCotApoor, so this field is filled only when the file
                                // has an attribute with exactly that name.
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("SalarioBaseCotApoor")))
                                    nominaentity.SalarioBaseCotApoor =  Decimal.Parse(XMLDataSet.Tables["Nomina"].Rows[0]["SalarioBaseCotApoor"].ToString());
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("SalarioDiarioIntegrado")))
                                    nominaentity.SalarioDiarioIntegrado = Decimal.Parse(XMLDataSet.Tables["Nomina"].Rows[0]["SalarioDiarioIntegrado"].ToString());
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("TipoContrato")))
                                    nominaentity.TipoContrato = XMLDataSet.Tables["Nomina"].Rows[0]["TipoContrato"].ToString();
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("TipoJornada")))
                                    nominaentity.TipoJornada =  XMLDataSet.Tables["Nomina"].Rows[0]["TipoJornada"].ToString();
                                // TipoRegimen is parsed as int, so a code with leading zeros such
                                // as 02 becomes 2, and any non-digit text throws.
                                if ((XMLDataSet.Tables["Nomina"].Columns.Contains("TipoRegimen")))
                                    nominaentity.TipoRegimen = int.Parse(XMLDataSet.Tables["Nomina"].Rows[0]["TipoRegimen"].ToString());

                                // revisar si existe el nodo Deduccion
                                if (XMLDataSet.Tables.Contains("Deducciones"))
                                {
                                    // An absent or empty Deducciones table skips the whole
                                    // deductions section with no error and leaves
                                    // DeduccionesEntity untouched.
                                    if (XMLDataSet.Tables["Deducciones"].Rows.Count > 0)
                                    {
                                        // encontramos el nodo deduccion
                                        nominaentity.DeduccionesEntity = new CFDLib.Entities.DeduccionesEntity();
                                        // Both totals come from row 0 of the Deducciones table
                                        // only.
                                        if ((XMLDataSet.Tables["Deducciones"].Columns.Contains("TotalExento")))
                                            nominaentity.DeduccionesEntity.TotalExento = Decimal.Parse( XMLDataSet.Tables["Deducciones"].Rows[0]["TotalExento"].ToString()) ;
                                        if ((XMLDataSet.Tables["Deducciones"].Columns.Contains("TotalGravado")))
                                            nominaentity.DeduccionesEntity.TotalGravado = Decimal.Parse(XMLDataSet.Tables["Deducciones"].Rows[0]["TotalGravado"].ToString()) ;

                                        // Revisamos si existen subnodos de deduccion
                                        if(XMLDataSet.Tables.Contains("Deduccion") && XMLDataSet.Tables["Deduccion"].Rows.Count > 0)
                                        {
                                            // This block runs only when a Deduccion table has
                                            // rows. When Deducciones has rows but no Deduccion
                                            // rows exist, the else branch throws, so a deductions
                                            // header without detail lines fails the whole file,
                                            // while the later sections are skipped silently when
                                            // their details are missing.
                                            nominaentity.DeduccionesEntity.DeduccionEntity = new List<CFDLib.Entities.DeduccionEntity>();

                                            // Every Deduccion row is taken in the order ReadXml
                                            // added it, regardless of which Deducciones element it
                                            // was nested in.
                                            foreach (DataRow drow in XMLDataSet.Tables["Deduccion"].Rows)
                                            {
                                                var dedentity = new CFDLib.Entities.DeduccionEntity();
                                                // The column checks are per table, so one row
                                                // missing an attribute that another row has yields
                                                // DBNull here: empty text for Clave, Concepto and
                                                // TipoDeduccion, and a FormatException for the two
                                                // amounts.
                                                if ((XMLDataSet.Tables["Deduccion"].Columns.Contains("Clave")))
                                                    dedentity.Clave =  drow["Clave"].ToString();
                                                if ((XMLDataSet.Tables["Deduccion"].Columns.Contains("Concepto")))
                                                    dedentity.Concepto =  drow["Concepto"].ToString();
                                                if ((XMLDataSet.Tables["Deduccion"].Columns.Contains("ImporteExento")))
                                                    dedentity.ImporteExento = Decimal.Parse( drow["ImporteExento"].ToString());
                                                if ((XMLDataSet.Tables["Deduccion"].Columns.Contains("ImporteGravado")))
                                                    dedentity.ImporteGravado = Decimal.Parse( drow["ImporteGravado"].ToString());
                                                if ((XMLDataSet.Tables["Deduccion"].Columns.Contains("TipoDeduccion")))
                                                    dedentity.TipoDeduccion =  drow["TipoDeduccion"].ToString();

                                                // Each row adds exactly one entry, so the list
                                                // length equals the Deduccion row count.
                                                nominaentity.DeduccionesEntity.DeduccionEntity.Add(dedentity);
                                            }// foreach Deduccion
                                        }
                                        else throw new System.Exception("Este archivo no tiene nodo deduccion.");
                                    }
                                }
                                //revisar si existe el nodo HorasExtras
                                if (XMLDataSet.Tables.Contains("HorasExtras"))
                                {
                                    // Both the HorasExtras and the HorasExtra tables must exist;
                                    // only rows of HorasExtra are read, so the outer element only
                                    // gates the section.
                                    if (XMLDataSet.Tables.Contains("HorasExtra"))
                                    {
                                        if (XMLDataSet.Tables["HorasExtra"].Rows.Count > 0)
                                        {
                                            // The list is created only when rows exist; otherwise
                                            // HorasExtraEntity keeps whatever value it already
                                            // had.
                                            nominaentity.HorasExtraEntity = new List<CFDLib.Entities.HoraExtraEntity>();
                                            foreach (DataRow drow in XMLDataSet.Tables["HorasExtra"].Rows)
                                            {
                                                var hraextraentity = new CFDLib.Entities.HoraExtraEntity();
                                                if ((XMLDataSet.Tables["HorasExtra"].Columns.Contains("Dias")))
                                                    hraextraentity.Dias =  int.Parse(drow["Dias"].ToString());
                                                // This HorasExtra column is an attribute of the
                                                // HorasExtra element, separate from the table of the
                                                // same name. Like Dias, it is parsed as int, so a
                                                // fractional value such as 1.5 throws.
                                                if ((XMLDataSet.Tables["HorasExtra"].Columns.Contains("HorasExtra")))
                                                    hraextraentity.HorasExtra =  int.Parse(drow["HorasExtra"].ToString());
                                                if ((XMLDataSet.Tables["HorasExtra"].Columns.Contains("ImportePagado")))
                                                    hraextraentity.ImportePagado =  Decimal.Parse (drow["ImportePagado"].ToString ());
                                                if ((XMLDataSet.Tables["HorasExtra"].Columns.Contains("TipoHoras")))
                                                    hraextraentity.TipoHoras =  drow["TipoHoras"].ToString();

                                                nominaentity.HorasExtraEntity.Add(hraextraentity);

                                            }
                                        }
                                    }
                                }

                                //revisar si existe el nodo Incapacidades
                                if (XMLDataSet.Tables.Contains("Incapacidades"))
                                {
                                    // Same two-level check as the overtime section: the
                                    // Incapacidades wrapper only gates the section, and the data
                                    // comes from the Incapacidad rows.
                                    if (XMLDataSet.Tables.Contains("Incapacidad"))
                                    {
                                        if (XMLDataSet.Tables["Incapacidad"].Rows.Count > 0)
                                        {
                                            nominaentity.IncapacidadEntity = new List<CFDLib.Entities.IncapacidadEntity>();
                                            // All Incapacidad rows are mapped one to one into the
                                            // new list, in table order.
                                            foreach (DataRow drow in XMLDataSet.Tables["Incapacidad"].Rows)
                                            {
                                                var incapacidadentity = new CFDLib.Entities.IncapacidadEntity();
                                                // Descuento and DiasIncapacidad are parsed as
                                                // decimal while TipoIncapacidad is parsed as int, so
                                                // a type code such as 01 becomes 1.
                                                if ((XMLDataSet.Tables["Incapacidad"].Columns.Contains("Descuento")))
                                                    incapacidadentity.Descuento =  Decimal.Parse (drow["Descuento"].ToString ());
                                                if ((XMLDataSet.Tables["Incapacidad"].Columns.Contains("DiasIncapacidad")))
                                                    incapacidadentity.DiasIncapacidad = Decimal.Parse(drow["DiasIncapacidad"].ToString ());
                                                if ((XMLDataSet.Tables["Incapacidad"].Columns.Contains("TipoIncapacidad")))
                                                    incapacidadentity.TipoIncapacidad =  int.Parse(drow["TipoIncapacidad"].ToString());

                                                nominaentity.IncapacidadEntity.Add(incapacidadentity);

                                            }
                                        }
                                    }
                                }

                                //revisar si existe el nodo Percepciones
                                if (XMLDataSet.Tables.Contains("Percepciones"))
                                {
                                    // PercepcionesEntity is created only when Percepcion rows
                                    // exist, so a Percepciones element that has totals but no
                                    // Percepcion children leaves PercepcionesEntity unset and its
                                    // totals unread.
                                    if (XMLDataSet.Tables.Contains("Percepcion"))
                                    {
                                        if (XMLDataSet.Tables["Percepcion"].Rows.Count > 0)
                                        {
                                            nominaentity.PercepcionesEntity = new CFDLib.Entities.PercepcionesEntity();

                                            // The totals are read from row 0 of the Percepciones
                                            // table, not summed from the Percepcion rows.
                                            if ((XMLDataSet.Tables["Percepciones"].Columns.Contains("TotalExento")))
                                                nominaentity.PercepcionesEntity.TotalExento = Decimal.Parse(XMLDataSet.Tables["Percepciones"].Rows[0]["TotalExento"].ToString()) ;
                                            if ((XMLDataSet.Tables["Percepciones"].Columns.Contains("TotalGravado")))
                                                nominaentity.PercepcionesEntity.TotalGravado =  Decimal.Parse(XMLDataSet.Tables["Percepciones"].Rows[0]["TotalGravado"].ToString()) ;
                                            //revisar si existe el nodo percepcion perteneciente a percepciones
                                            foreach (DataRow drow in XMLDataSet.Tables["Percepcion"].Rows)
                                            {
                                                // One PercepcionEntity per Percepcion row, with the
                                                // same DBNull behaviour as the deduction rows for
                                                // attributes missing on some rows.
                                                var percepcionentity = new CFDLib.Entities.PercepcionEntity();
                                                if ((XMLDataSet.Tables["Percepcion"].Columns.Contains("Clave")))
                                                    percepcionentity.Clave =   drow["Clave"].ToString();
                                                if ((XMLDataSet.Tables["Percepcion"].Columns.Contains("Concepto")))
                                                    percepcionentity.Concepto =  drow["Concepto"].ToString();
                                                if ((XMLDataSet.Tables["Percepcion"].Columns.Contains("ImporteExento")))
                                                    percepcionentity.ImporteExento =  Decimal.Parse (drow["ImporteExento"].ToString ());
                                                if ((XMLDataSet.Tables["Percepcion"].Columns.Contains("ImporteGravado")))
                                                    percepcionentity.ImporteGravado = Decimal.Parse( drow["ImporteGravado"].ToString ());
                                                if ((XMLDataSet.Tables["Percepcion"].Columns.Contains("TipoPercepcion")))
                                                    percepcionentity.TipoPercepcion =  drow["TipoPercepcion"].ToString();

                                                // Rows are appended to the PersepcionEntity
                                                // collection of the new PercepcionesEntity. This
                                                // method does not assign that collection, so it
                                                // relies on the PercepcionesEntity constructor to
                                                // provide it.
                                                nominaentity.PercepcionesEntity.PersepcionEntity.Add(percepcionentity);
                                            }

                                        }
                                    }
                                }


                                // This return is reached only after the Nomina header was read and
                                // each optional section was processed or skipped.
                                return nominaentity;
                            }
                            else
                            {
                                // Message used when the Nomina table exists but holds no rows.
                                throw new System.Exception("El archivo no tiene informacion relacionada con el complemento Nomina.");
                            }

                        }
                        else
                        {
                            // Thrown when the file has no Nomina element at all, for instance a
                            // CFDI that does not carry the payroll complement.
                            throw new System.Exception("El archivo no tiene informacion relacionada con el complemento Nomina.");
                        }
                    }
                    else
                    {
                        throw new System.Exception("El archivo no tiene informacion relacionada con el complemento Nomina.");
                    }
                }
                else
                {
                    // A null or empty path throws before any file access.
                    throw new System.Exception("No pude obtener acceso a la ruta del xml.");
                }
            }
            catch (System.Exception Ex)
            {
                // Every exception thrown inside the try, including the ones above, is replaced by
                // a new System.Exception whose message is the original message, a newline and the
                // original stack trace. The original type is not kept, so callers can only catch
                // System.Exception and must read the message to tell the causes apart.
                throw new System.Exception(Ex.Message + "\n" + Ex.StackTrace);
            }
        }

        /// <summary>
        /// Loads a CFDI 3.3 file and hands the mapping to the overload that takes a DataSet,
        /// passing the already deserialized Comprobante through unchanged.
        /// </summary>
        private CFDLib.Entities.Complementos.Nomina12.NominaEntity CreateNomina12Object3_3(string FileName, CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante)
        {
            try
            {
                var nominaentity = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();
                // A null or empty path throws before the file is touched.
                if (!string.IsNullOrEmpty(FileName))
                {
                    var XMLDataSet = new System.Data.DataSet();
                    // The same ReadXml inference as above applies, so the overload receives
                    // element-named tables with string columns.
                    XMLDataSet.ReadXml(FileName);

                    // The overload's result is returned as is, and any exception it throws is
                    // wrapped by the catch below in the same way as a read failure.
                    return CreateNomina12Object3_3(XMLDataSet, Comprobante);
                }
                else
                {
                    throw new System.Exception("No pude obtener acceso a la ruta del xml.");
                }
            }
            catch (System.Exception Ex)
            {
                // Same wrapping as CreateNominaObject. If the caught exception was already wrapped
                // this way, its message gains one more stack trace block.
                throw new System.Exception(Ex.Message + "\n" + Ex.StackTrace);
            }
         }

    }
}
