/*
 * Copies data from parsed comprobante objects into the tables of the shared dataAditionals
 * DataSet, and builds standalone payroll receipt tables. Each Load_ method acts only when origen
 * equals one exact literal ("Clientes", "Proveedores" or "Recibos de Nómina") and otherwise
 * returns without adding anything. The payroll loaders first build a payroll entity through
 * CreateNomina12Object3_3 or CreateNomina12Object4_0 and add nothing when it is null.
 * AddBookAditionalToImport records one master row per book, with a timestamped table name, its key
 * fields and an overwrite flag. GetNominaBookDataSet_List turns each payroll entity of a 3.2
 * comprobante into its own gRecibos table, and every row in it is prefilled by FillRowInfo before
 * its movement columns are set.
 */
using CFDLib.Entities.Complementos.Nomina12;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region --- Load DataSets 3.3 ---

        /// <summary>
        /// Adds one eEmployee row for a 3.3 comprobante, but only when origen is exactly "Recibos
        /// de Nómina" and a payroll object can be built. The comparison is ordinal, so a value that
        /// differs in case or lacks the accent adds nothing. RFC and Nombre come from the
        /// comprobante's Receptor. Job, social security and bank data come from the payroll
        /// complement's Receptor, and the issuer fills the company columns. No duplicate check is
        /// made, so each call adds a new row even for an employee already present.
        /// </summary>
        private void Load_eEmployee_33(DataSet Ds, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante33, String origen)
        {
            try
            {
                if (origen == "Recibos de Nómina")
                {
                    // The payroll object is built from Ds and the comprobante. Inside the matching
                    // origen, a null result is the only case that skips the row.
                    CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina = CreateNomina12Object3_3(Ds, Comprobante33);

                    if (Nomina != null)
                    {
                        DataRow newRow = dataAditionals.Tables["eEmployee"].NewRow();

                        newRow["RFC"] = Comprobante33.Receptor.Rfc;
                        newRow["Nombre"] = Comprobante33.Receptor.Nombre;
                        newRow["NumEmpleado"] = Nomina.Receptor.NumEmpleado;
                        newRow["Curp"] = Nomina.Receptor.Curp;
                        newRow["Departamento"] = Nomina.Receptor.Departamento;
                        newRow["Puesto"] = Nomina.Receptor.Puesto;
                        newRow["Antiguedad"] = Nomina.Receptor.Antigüedad;
                        newRow["NumSeguridadSocial"] = Nomina.Receptor.NumSeguridadSocial;
                        newRow["RiesgoPuesto"] = Nomina.Receptor.RiesgoPuesto;
                        newRow["TipoRegimen"] = Nomina.Receptor.TipoRegimen;
                        newRow["TipoJornada"] = Nomina.Receptor.TipoJornada;
                        newRow["TipoContrato"] = Nomina.Receptor.TipoContrato;
                        newRow["Sindicalizado"] = Nomina.Receptor.Sindicalizado;
                        // Only this date goes through ValidDate. The other Receptor fields are
                        // assigned unchanged.
                        newRow["FechaInicioRelLaboral"] = ValidDate(Nomina.Receptor.FechaInicioRelLaboral);
                        newRow["PeriodicidadPago"] = Nomina.Receptor.PeriodicidadPago;
                        newRow["SalarioBaseCotApor"] = Nomina.Receptor.SalarioBaseCotApor;
                        newRow["SalarioDiarioIntegrado"] = Nomina.Receptor.SalarioDiarioIntegrado;
                        newRow["CuentaBancaria"] = Nomina.Receptor.CuentaBancaria;
                        newRow["Banco"] = Nomina.Receptor.Banco;
                        newRow["ClaveEntFed"] = Nomina.Receptor.ClaveEntFed;
                        newRow["RFCEmpresa"] = Comprobante33.Emisor.Rfc;
                        newRow["RazonSocial"] = Comprobante33.Emisor.Nombre;
                        newRow["MetodoDePago"] = Comprobante33.MetodoPago;
                        // Every new employee row starts with EstatusMigracionZalbeno at 0, and
                        // nothing in this file changes it later.
                        newRow["EstatusMigracionZalbeno"] = 0;

                        // newRow.Table is the table that created the row, so the row lands in
                        // eEmployee. Until this Add the row is detached and not part of the table,
                        // and any constraint violation raised here goes to the catch below.
                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (Exception E)
            {
                // Callers receive a plain Exception that carries only the original message. The
                // original exception type is not available to them.
                throw new Exception(E.Message);
            }
        }

        /// <summary>
        /// For origen "Clientes", adds one eProduct row per concepto of a 3.3 comprobante, in
        /// document order. Nothing is merged, so repeated product keys give repeated rows.
        /// </summary>
        private void Load_eProduct_33(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante33, String origen)
        {
            try
            {
                if (origen == "Clientes")
                {
                    // A null Conceptos collection makes this foreach throw, and the catch then
                    // rewraps the exception.
                    foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto Concepto33 in Comprobante33.Conceptos)
                    {
                        DataRow newRow = dataAditionals.Tables["eProduct"].NewRow();

                        // A null, empty or whitespace-only NoIdentificacion becomes "Sin
                        // Clasificar". Otherwise the key is trimmed, so " AB12 " is stored as
                        // "AB12". Descripcion and Unidad are copied without trimming.
                        newRow["Clave"] = String.IsNullOrWhiteSpace(Concepto33.NoIdentificacion) ? "Sin Clasificar" : Concepto33.NoIdentificacion.Trim();
                        newRow["Descripcion"] = Concepto33.Descripcion;
                        newRow["Medida"] = Concepto33.Unidad;
                        newRow["ValorUnitario"] = Concepto33.ValorUnitario;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (Exception E)
            {
                throw new Exception(E.Message);
            }
        }

        /// <summary>
        /// For origen "Proveedores", adds one eProductSupplier row per concepto of a 3.3
        /// comprobante. Key handling is the same as in Load_eProduct_33. Each row also carries the
        /// issuer's RFC and name, so the same key from two issuers gives rows that can be told
        /// apart.
        /// </summary>
        private void Load_eProductSupplier_33(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante33, String origen)
        {
            try
            {
                if (origen == "Proveedores")
                {
                    foreach (LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto Concepto33 in Comprobante33.Conceptos)
                    {
                        DataRow newRow = dataAditionals.Tables["eProductSupplier"].NewRow();

                        newRow["Clave"] = String.IsNullOrWhiteSpace(Concepto33.NoIdentificacion) ? "Sin Clasificar" : Concepto33.NoIdentificacion.Trim(); ;
                        newRow["Descripcion"] = Concepto33.Descripcion;
                        newRow["Medida"] = Concepto33.Unidad;
                        newRow["ValorUnitario"] = Concepto33.ValorUnitario;
                        // The issuer data is repeated on every concepto row of the same
                        // comprobante.
                        newRow["RFCProveedor"] = Comprobante33.Emisor.Rfc;
                        newRow["RazonSocialProveedor"] = Comprobante33.Emisor.Nombre;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (Exception E)
            {
                throw new Exception(E.Message);
            }
        }

        private void Load_eEmployeeConcept_33(DataSet Ds, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante Comprobante33, String origen)
        {
            try
            {
                if (origen == "Recibos de Nómina")
                {
                    CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina = CreateNomina12Object3_3(Ds, Comprobante33);

                    if (Nomina != null)
                    {
                        // Either a null Percepciones node or a null inner list skips all
                        // perception and overtime rows.
                        if (Nomina.Percepciones != null && Nomina.Percepciones.Percepciones != null && Nomina.Percepciones.Percepciones.Count > 0)
                        {
                            foreach (PercepcionEntity Percepcion in Nomina.Percepciones.Percepciones)
                            {
                                DataRow newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();

                                newRow["Clave"] = Percepcion.Clave;
                                newRow["Descripcion"] = Percepcion.Concepto;
                                newRow["Medida"] = "Servicio";
                                newRow["CodigoProducto"] = "P";
                                newRow["ValorUnitario"] = 0;

                                // The perception row is added before newRow is reused below, so
                                // the overtime rows that follow do not change it.
                                newRow.Table.Rows.Add(newRow);

                                if (Percepcion.HorasExtra != null && Percepcion.HorasExtra.Count > 0)
                                {
                                    foreach (HorasExtraEntity horas in Percepcion.HorasExtra)
                                    {
                                        newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();

                                        // Overtime entries have no key or concept of their own, so
                                        // TipoHoras fills both Clave and Descripcion.
                                        newRow["Clave"] = horas.TipoHoras;
                                        newRow["Descripcion"] = horas.TipoHoras;
                                        newRow["Medida"] = "Servicio";
                                        newRow["CodigoProducto"] = "H";
                                        newRow["ValorUnitario"] = 0;

                                        newRow.Table.Rows.Add(newRow);
                                    }
                                }
                            }
                        }

                        // Deductions are checked separately, so a receipt without perceptions can
                        // still produce D rows.
                        if (Nomina.Deducciones != null && Nomina.Deducciones.Deducciones != null && Nomina.Deducciones.Deducciones.Count > 0)
                        {
                            foreach (DeduccionEntity deducciones in Nomina.Deducciones.Deducciones)
                            {
                                DataRow newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();

                                newRow["Clave"] = deducciones.Clave;
                                newRow["Descripcion"] = deducciones.Concepto;
                                newRow["Medida"] = "Servicio";
                                newRow["CodigoProducto"] = "D";
                                newRow["ValorUnitario"] = 0;

                                newRow.Table.Rows.Add(newRow);
                            }
                        }


                        // Disabilities are a list held directly on the payroll object, not inside
                        // a wrapper node like perceptions and deductions. TipoIncapacidad fills
                        // both Clave and Descripcion.
                        if (Nomina.Incapacidades != null && Nomina.Incapacidades.Count > 0)
                        {
                            foreach (IncapacidadEntity Incapacidades in Nomina.Incapacidades)
                            {
                                DataRow newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();

                                newRow["Clave"] = Incapacidades.TipoIncapacidad;
                                newRow["Descripcion"] = Incapacidades.TipoIncapacidad;
                                newRow["Medida"] = "Servicio";
                                newRow["CodigoProducto"] = "I";
                                newRow["ValorUnitario"] = 0;

                                newRow.Table.Rows.Add(newRow);
                            }
                        }
                    }
                }
            }
            catch (Exception E)
            {
                // As in the other loaders, only the message of the failure reaches the caller.
                throw new Exception(E.Message);
            }
        }

        #endregion

        #region --- Load DataSets 4.0 ---

        /// <summary>
        /// For origen "Clientes", adds one eClient row from the Receptor of a 4.0 comprobante.
        /// Receptor.Nombre fills both RazonSocial and NombreComercial. The 4.0-only fields, such as
        /// RegimenFiscalReceptor, are copied as they are.
        /// </summary>
        private void Load_eClient_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, String origen)
        {
            try
            {
                if (origen == "Clientes")
                {
                    DataRow newRow = dataAditionals.Tables["eClient"].NewRow();

                    newRow["RFC"] = Comprobante40.Receptor.Rfc;
                    newRow["RazonSocial"] = Comprobante40.Receptor.Nombre;
                    newRow["NombreComercial"] = Comprobante40.Receptor.Nombre;
                    newRow["UsoCFDI"] = Comprobante40.Receptor.UsoCFDI;
                    newRow["NumRegIdTrib"] = Comprobante40.Receptor.NumRegIdTrib;
                    newRow["ResidenciaFiscal"] = Comprobante40.Receptor.ResidenciaFiscal;
                    newRow["RegimenFiscalReceptor"] = Comprobante40.Receptor.RegimenFiscalReceptor;

                    newRow.Table.Rows.Add(newRow);
                }
            }
            catch (Exception E)
            {
                throw new Exception(E.Message);
            }
        }

        /// <summary>
        /// For origen "Proveedores", adds one eSupplier row from the issuer of a 4.0 comprobante.
        /// Nombre fills both name columns.
        /// </summary>
        private void Load_eSupplier_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, String origen)
        {
            try
            {
                if (origen == "Proveedores")
                {
                    DataRow newRow = dataAditionals.Tables["eSupplier"].NewRow();

                    newRow["RFC"] = Comprobante40.Emisor.Rfc;
                    newRow["RazonSocial"] = Comprobante40.Emisor.Nombre;
                    newRow["NombreComercial"] = Comprobante40.Emisor.Nombre;
                    // The issuer's RegimenFiscal is stored in the column named
                    // RegimenFiscalReceptor.
                    newRow["RegimenFiscalReceptor"] = Comprobante40.Emisor.RegimenFiscal;

                    newRow.Table.Rows.Add(newRow);
                }
            }
            catch (Exception E)
            {
                throw new Exception(E.Message);
            }
        }

        /// <summary>
        /// Maps a 4.0 comprobante to an eEmployee row with the same columns and sources as
        /// Load_eEmployee_33. Only the builder differs: CreateNomina12Object4_0. Both builders
        /// return the same NominaEntity type, so a column change made in one method needs the same
        /// change in the other to keep the rows alike.
        /// </summary>
        private void Load_eEmployee_40(DataSet Ds, CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, String origen)
        {
            try
            {
                if (origen == "Recibos de Nómina")
                {
                    CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina = CreateNomina12Object4_0(Ds, Comprobante40);

                    if (Nomina != null)
                    {
                        DataRow newRow = dataAditionals.Tables["eEmployee"].NewRow();

                        newRow["RFC"] = Comprobante40.Receptor.Rfc;
                        newRow["Nombre"] = Comprobante40.Receptor.Nombre;
                        newRow["NumEmpleado"] = Nomina.Receptor.NumEmpleado;
                        newRow["Curp"] = Nomina.Receptor.Curp;
                        newRow["Departamento"] = Nomina.Receptor.Departamento;
                        newRow["Puesto"] = Nomina.Receptor.Puesto;
                        newRow["Antiguedad"] = Nomina.Receptor.Antigüedad;
                        newRow["NumSeguridadSocial"] = Nomina.Receptor.NumSeguridadSocial;
                        newRow["RiesgoPuesto"] = Nomina.Receptor.RiesgoPuesto;
                        newRow["TipoRegimen"] = Nomina.Receptor.TipoRegimen;
                        newRow["TipoJornada"] = Nomina.Receptor.TipoJornada;
                        newRow["TipoContrato"] = Nomina.Receptor.TipoContrato;
                        newRow["Sindicalizado"] = Nomina.Receptor.Sindicalizado;
                        newRow["FechaInicioRelLaboral"] = ValidDate(Nomina.Receptor.FechaInicioRelLaboral);
                        newRow["PeriodicidadPago"] = Nomina.Receptor.PeriodicidadPago;
                        newRow["SalarioBaseCotApor"] = Nomina.Receptor.SalarioBaseCotApor;
                        newRow["SalarioDiarioIntegrado"] = Nomina.Receptor.SalarioDiarioIntegrado;
                        newRow["CuentaBancaria"] = Nomina.Receptor.CuentaBancaria;
                        newRow["Banco"] = Nomina.Receptor.Banco;
                        newRow["ClaveEntFed"] = Nomina.Receptor.ClaveEntFed;
                        newRow["RFCEmpresa"] = Comprobante40.Emisor.Rfc;
                        newRow["RazonSocial"] = Comprobante40.Emisor.Nombre;
                        newRow["MetodoDePago"] = Comprobante40.MetodoPago;
                        newRow["EstatusMigracionZalbeno"] = 0;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (Exception E)
            {
                throw new Exception(E.Message);
            }
        }

        /// <summary>
        /// Gives the 4.0 counterpart of Load_eProduct_33, with the same origen test, the "Sin
        /// Clasificar" fallback and trimming of the key.
        /// </summary>
        private void Load_eProduct_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, String origen)
        {
            try
            {
                if (origen == "Clientes")
                {
                    foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto Concepto40 in Comprobante40.Conceptos)
                    {
                        DataRow newRow = dataAditionals.Tables["eProduct"].NewRow();

                        newRow["Clave"] = String.IsNullOrWhiteSpace(Concepto40.NoIdentificacion) ? "Sin Clasificar" : Concepto40.NoIdentificacion.Trim();
                        newRow["Descripcion"] = Concepto40.Descripcion;
                        newRow["Medida"] = Concepto40.Unidad;
                        newRow["ValorUnitario"] = Concepto40.ValorUnitario;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (Exception E)
            {
                throw new Exception(E.Message);
            }
        }

        /// <summary>
        /// Gives the 4.0 counterpart of Load_eProductSupplier_33. Each concepto row is tagged with
        /// the issuer's RFC and name.
        /// </summary>
        private void Load_eProductSupplier_40(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, String origen)
        {
            try
            {
                if (origen == "Proveedores")
                {
                    foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto Concepto40 in Comprobante40.Conceptos)
                    {
                        DataRow newRow = dataAditionals.Tables["eProductSupplier"].NewRow();

                        newRow["Clave"] = String.IsNullOrWhiteSpace(Concepto40.NoIdentificacion) ? "Sin Clasificar" : Concepto40.NoIdentificacion.Trim();
                        newRow["Descripcion"] = Concepto40.Descripcion;
                        newRow["Medida"] = Concepto40.Unidad;
                        newRow["ValorUnitario"] = Concepto40.ValorUnitario;
                        newRow["RFCProveedor"] = Comprobante40.Emisor.Rfc;
                        newRow["RazonSocialProveedor"] = Comprobante40.Emisor.Nombre;

                        newRow.Table.Rows.Add(newRow);
                    }
                }
            }
            catch (Exception E)
            {
                throw new Exception(E.Message);
            }
        }

        private void Load_eEmployeeConcept_40(DataSet Ds, CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40, String origen)
        {
            try
            {
                if (origen == "Recibos de Nómina")
                {
                    CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina = CreateNomina12Object4_0(Ds, Comprobante40);

                    if (Nomina != null)
                    {
                        if (Nomina.Percepciones != null && Nomina.Percepciones.Percepciones != null && Nomina.Percepciones.Percepciones.Count > 0)
                        {
                            foreach (PercepcionEntity Percepcion in Nomina.Percepciones.Percepciones)
                            {
                                DataRow newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();

                                newRow["Clave"] = Percepcion.Clave;
                                newRow["Descripcion"] = Percepcion.Concepto;
                                newRow["Medida"] = "Servicio";
                                newRow["CodigoProducto"] = "P";
                                newRow["ValorUnitario"] = 0;

                                newRow.Table.Rows.Add(newRow);

                                if (Percepcion.HorasExtra != null && Percepcion.HorasExtra.Count > 0)
                                {
                                    foreach (HorasExtraEntity horas in Percepcion.HorasExtra)
                                    {
                                        newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();

                                        newRow["Clave"] = horas.TipoHoras;
                                        newRow["Descripcion"] = horas.TipoHoras;
                                        newRow["Medida"] = "Servicio";
                                        newRow["CodigoProducto"] = "H";
                                        newRow["ValorUnitario"] = 0;

                                        newRow.Table.Rows.Add(newRow);
                                    }
                                }
                            }
                        }

                        if (Nomina.Deducciones != null && Nomina.Deducciones.Deducciones != null && Nomina.Deducciones.Deducciones.Count > 0)
                        {
                            foreach (DeduccionEntity deducciones in Nomina.Deducciones.Deducciones)
                            {
                                DataRow newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();

                                newRow["Clave"] = deducciones.Clave;
                                newRow["Descripcion"] = deducciones.Concepto;
                                newRow["Medida"] = "Servicio";
                                newRow["CodigoProducto"] = "D";
                                newRow["ValorUnitario"] = 0;

                                newRow.Table.Rows.Add(newRow);
                            }
                        }


                        if (Nomina.Incapacidades != null && Nomina.Incapacidades.Count > 0)
                        {
                            foreach (IncapacidadEntity Incapacidades in Nomina.Incapacidades)
                            {
                                DataRow newRow = dataAditionals.Tables["eProductTrabajador"].NewRow();

                                newRow["Clave"] = Incapacidades.TipoIncapacidad;
                                newRow["Descripcion"] = Incapacidades.TipoIncapacidad;
                                newRow["Medida"] = "Servicio";
                                newRow["CodigoProducto"] = "I";
                                newRow["ValorUnitario"] = 0;

                                newRow.Table.Rows.Add(newRow);
                            }
                        }
                    }
                }
            }
            catch (Exception E)
            {
                throw new Exception(E.Message);
            }
        }

        #endregion

        #region --- Agregar Bitacora ---

        /// <summary>
        /// Adds one AditionalBooksMaster row that describes a book to import. Unlike the loaders,
        /// it has no origen test and no try/catch, so any exception reaches the caller unchanged.
        /// </summary>
        private void AddBookAditionalToImport(String BookName, String[] fieldsKey, Boolean overwrite)
        {
            // The name is "#" followed by BookName and then year, month, day, hour, minute and
            // second as plain numbers, with no padding or separators. For example, month 3, day 4,
            // hour 9, minute 5 and second 7 add "34957" after the year.
            String NameTable = String.Format("#{0}{1}{2}{3}{4}{5}{6}", BookName, DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);

            // Tabla de Libros Maestro
            DataRow newRow = dataAditionals.Tables["AditionalBooksMaster"].NewRow();
            newRow["Book"] = BookName;
            newRow["TableTemp"] = NameTable;
            // The key fields are joined with commas, so {"RFC","Clave"} becomes "RFC,Clave". An
            // empty array gives an empty string, and a null array makes ToList throw.
            newRow["FieldsKey"] = String.Join(",", fieldsKey.ToList());
            newRow["Overwrite"] = overwrite;
            dataAditionals.Tables["AditionalBooksMaster"].Rows.Add(newRow);

        }

        #endregion

        #region --- Load De Nómina ---

        /// <summary>
        /// Builds one gRecibos table per payroll entity that CreateNominaObject_List returns for a
        /// 3.2 comprobante. Within a table, rows go in this order: deductions (D), perceptions (P),
        /// overtime (H), then disabilities (I). Every row repeats the full header that FillRowInfo
        /// writes. Tables are named gRecibos1, gRecibos2 and so on by position, and tables without
        /// rows are dropped. For example, three entities where the second has no movements give
        /// gRecibos1 and gRecibos3.
        /// </summary>
        public List<DataTable> GetNominaBookDataSet_List(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante, String UUID)
        {
            List<DataTable> listaTablas = new List<DataTable>();

            try
            {
                int ReciboNro = 0;

                List<CFDLib.Entities.NominaEntity> ListNomina = CreateNominaObject_List(Comprobante);

                foreach (CFDLib.Entities.NominaEntity Nomina in ListNomina)
                {
                    // The counter goes up before the table is built, so numbering starts at 1 and
                    // also counts receipts whose table is later dropped.
                    ReciboNro = ReciboNro + 1;

                    // Each receipt gets a fresh schema table, so rows from different receipts
                    // never share a table.
                    DataTable gRecibo = CLS_SchemaTables.gRecibos();
                    gRecibo.TableName = string.Format("gRecibos{0}", ReciboNro);

                    if (Nomina.DeduccionesEntity != null)
                    {
                        // Only the container is null-checked here. Its inner list is expected to
                        // be non-null whenever the container exists.
                        if (Nomina.DeduccionesEntity.DeduccionEntity.Count > 0)
                        {
                            foreach (CFDLib.Entities.DeduccionEntity Deducciones in Nomina.DeduccionesEntity.DeduccionEntity)
                            {
                                DataRow newRow = gRecibo.NewRow(); ;
                                // FillRowInfo fills a second new row and returns it, and the
                                // movement columns are then written on top of it. Totals and
                                // ClaveNomina are recomputed for every movement row.
                                newRow = FillRowInfo(Comprobante, Nomina, gRecibo.NewRow(), UUID);
                                newRow["TipoMovimiento"] = "D";
                                newRow["TipoPercepcion_Deduccion"] = Deducciones.TipoDeduccion;
                                newRow["Concepto"] = Deducciones.Concepto;
                                newRow["Clave"] = Deducciones.Clave;
                                newRow["ImporteExento"] = Deducciones.ImporteExento;
                                newRow["ImporteGravado"] = Deducciones.ImporteGravado;
                                // Each row built in this method is marked with Procesado set to 1.
                                newRow["Procesado"] = 1;

                                gRecibo.Rows.Add(newRow);
                            }
                        }
                    }

                    if (Nomina.PercepcionesEntity != null)
                    {
                        // The perception list is reached through the property PersepcionEntity,
                        // spelled as the entity defines it.
                        if (Nomina.PercepcionesEntity.PersepcionEntity.Count > 0)
                        {
                            foreach (CFDLib.Entities.PercepcionEntity Percepciones in Nomina.PercepcionesEntity.PersepcionEntity)
                            {
                                DataRow newRow = gRecibo.NewRow(); ;
                                newRow = FillRowInfo(Comprobante, Nomina, gRecibo.NewRow(), UUID);
                                newRow["TipoMovimiento"] = "P";
                                newRow["TipoPercepcion_Deduccion"] = Percepciones.TipoPercepcion;
                                newRow["Concepto"] = Percepciones.Concepto;
                                newRow["Clave"] = Percepciones.Clave;
                                newRow["ImporteExento"] = Percepciones.ImporteExento;
                                newRow["ImporteGravado"] = Percepciones.ImporteGravado;
                                newRow["Procesado"] = 1;

                                gRecibo.Rows.Add(newRow);
                            }
                        }
                    }

                    // Overtime lives directly on the payroll entity, not under perceptions, so H
                    // rows are added even when there are no perceptions.
                    if (Nomina.HorasExtraEntity != null && Nomina.HorasExtraEntity.Count > 0)
                    {
                        foreach (CFDLib.Entities.HoraExtraEntity Hora in Nomina.HorasExtraEntity)
                        {
                            DataRow newRow = gRecibo.NewRow(); ;
                            newRow = FillRowInfo(Comprobante, Nomina, gRecibo.NewRow(), UUID);
                            newRow["TipoMovimiento"] = "H";
                            // These values replace the "0" placeholders that FillRowInfo writes.
                            // Concepto, Clave and the importes are not set on H rows, so they keep
                            // whatever the gRecibos schema gives them.
                            newRow["DiasHorasExtra"] = Hora.Dias;
                            newRow["HorasExtra"] = Hora.HorasExtra;
                            newRow["ImportePagadoHorasExtra"] = Hora.ImportePagado;
                            newRow["TipoHorasExtra"] = Hora.TipoHoras;
                            newRow["Procesado"] = 1;

                            gRecibo.Rows.Add(newRow);
                        }
                    }

                    if (Nomina.IncapacidadEntity != null && Nomina.IncapacidadEntity.Count > 0)
                    {
                        foreach (CFDLib.Entities.IncapacidadEntity Incapacidad in Nomina.IncapacidadEntity)
                        {
                            DataRow newRow = gRecibo.NewRow(); ;
                            newRow = FillRowInfo(Comprobante, Nomina, gRecibo.NewRow(), UUID);
                            newRow["TipoMovimiento"] = "I";
                            // Disability values replace FillRowInfo's "0" placeholders in the same
                            // way.
                            newRow["DescuentoIncapacidad"] = Incapacidad.Descuento;
                            newRow["DiasIncapacidad"] = Incapacidad.DiasIncapacidad;
                            newRow["TipoIncapacidad"] = Incapacidad.TipoIncapacidad;
                            newRow["Procesado"] = 1;

                            gRecibo.Rows.Add(newRow);
                        }
                    }

                    // A receipt with no deductions, perceptions, overtime or disabilities produces
                    // an empty table, and that table is left out of the result.
                    if (gRecibo.Rows.Count > 0) listaTablas.Add(gRecibo);
                }


                return listaTablas;
            }
            catch (Exception E)
            {
                // Any failure for any receipt is passed on to the caller with its cause attached.
                // An invoice with no receipts returns an empty list instead.
                throw new Exception(E.Message, E);
            }
        }

        /// <summary>
        /// Writes the header columns shared by every movement row into Row and returns the same
        /// row. Subtotal is exempt plus taxed perceptions, and Total is Subtotal minus exempt plus
        /// taxed deductions. A missing group counts as 0. For example, perceptions of 1000 exempt
        /// and 4000 taxed with deductions of 300 and 700 give Subtotal 5000 and Total 4000. Without
        /// deductions, Total equals 5000.
        /// </summary>
        private DataRow FillRowInfo(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante, CFDLib.Entities.NominaEntity Nomina, DataRow Row, String UUID)
        {
            Double TotalExcentoPercepciones = 0;
            Double TotalGravadoPercepciones = 0;
            Double TotalExcentoDeducciones = 0;
            Double TotalGravadoDeducciones = 0;

            //TOTALES DE PERCEPCIONES
            if (Nomina.PercepcionesEntity != null)
            {
                TotalExcentoPercepciones = Convert.ToDouble(Nomina.PercepcionesEntity.TotalExento);
                TotalGravadoPercepciones = Convert.ToDouble(Nomina.PercepcionesEntity.TotalGravado);
            }


            // The serie and folio are joined with no separator, so "A" and "123" give "A123". A
            // null part contributes nothing to the concatenation.
            Row["Series_Folios"] = Comprobante.serie + Comprobante.folio;
            Row["Folio"] = Comprobante.folio;
            Row["Serie"] = Comprobante.serie;
            // Sucursal is fixed at 1, and NoControl, Email and IVAImporte are written as DBNull.
            Row["Sucursal"] = 1;
            Row["Moneda"] = Comprobante.Moneda;

            // The exchange rate is written only when its text parses as a double in the current
            // culture. Otherwise the column keeps its schema default and no exception is raised.
            if (Comprobante.TipoCambio != null && !string.IsNullOrEmpty(Comprobante.TipoCambio.ToString()))
            {
                double currentTipoDeCambio;
                if (double.TryParse(Comprobante.TipoCambio.ToString(), out currentTipoDeCambio))
                {
                    Row["TipodeCambio"] = Convert.ToDouble(Comprobante.TipoCambio);
                }
            }

            Row["NoControl"] = DBNull.Value;
            Row["MetodoPago"] = Comprobante.metodoDePago;
            Row["CondicionesDePago"] = Comprobante.condicionesDePago;
            Row["FormaPago"] = Comprobante.formaDePago;
            Row["RFC"] = Comprobante.Receptor.rfc;
            Row["RazonSocial"] = Comprobante.Receptor.nombre;
            // A null Domicilio throws here, with the same result for the caller as an empty
            // Conceptos list.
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
            // Subtotal uses only the perception totals, which were read above. Deductions are read
            // further down and affect only Total.
            Row["Subtotal"] = (TotalExcentoPercepciones + TotalGravadoPercepciones);
            Row["IVAImporte"] = DBNull.Value;
            // Every row built here is labelled "Importado OK", because failures throw before the
            // row is returned.
            Row["ErrorMessage"] = "Importado OK";

            //TOTALES DE Deducciones
            if (Nomina.DeduccionesEntity != null)
            {
                TotalExcentoDeducciones = Convert.ToDouble(Nomina.DeduccionesEntity.TotalExento);
                TotalGravadoDeducciones = Convert.ToDouble(Nomina.DeduccionesEntity.TotalGravado);
            }


            Row["Total"] = (TotalExcentoPercepciones + TotalGravadoPercepciones) - (TotalExcentoDeducciones + TotalGravadoDeducciones);
            // An empty Conceptos list throws here. Inside GetNominaBookDataSet_List that makes the
            // whole call throw.
            Row["ConceptoPago"] = Comprobante.Conceptos[0].descripcion;
            Row["RegistroPatronal"] = Nomina.RegistroPatronal;
            Row["NumEmpleado"] = Nomina.NumEmpleado;
            Row["CURP"] = Nomina.Curp;
            Row["TipoRegimen"] = Nomina.TipoRegimen;
            Row["NumSeguridadSocial"] = Nomina.NumSeguridadSocial;
            // Any year before 1753 is replaced by the first of January 1754, so an unset DateTime
            // (year 1) is stored as 1754-01-01 while a 1753 date is kept. The same rule applies to
            // the other payroll dates below.
            Row["FechaPago"] = Nomina.FechaPago.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaPago;
            Row["FechaInicialPago"] = Nomina.FechaInicialPago.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaInicialPago;
            Row["FechaFinalPago"] = Nomina.FechaFinalPago.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaFinalPago;
            Row["NumDiasPagados"] = Nomina.NumDiasPagados;
            Row["Departamento"] = Nomina.Departamento;
            Row["CLABE"] = Nomina.Clabe;
            Row["Banco"] = Nomina.Banco;
            Row["FechaInicioRelLaboral"] = Nomina.FechaInicioRelLaboral.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaInicioRelLaboral;
            Row["Antiguedad"] = Nomina.Antiguedad;
            Row["Puesto"] = Nomina.Puesto;
            Row["TipoContrato"] = Nomina.TipoContrato;
            Row["TipoJornada"] = Nomina.TipoJornada;
            Row["PeriodicidadPago"] = Nomina.PeriodicidadPago;
            // ClaveNomina reads RFC, NumEmpleado and ConceptoPago back from Row, so it must stay
            // after those assignments. A DBNull value turns into an empty string through ToString.
            // The pay period dates are passed unclamped, not in the substituted form stored in the
            // row.
            Row["ClaveNomina"] = CrearClaveNomina(Row["RFC"].ToString(), Row["NumEmpleado"].ToString(), Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row["ConceptoPago"].ToString(), UUID);
            Row["SalarioBaseCotApor"] = Nomina.SalarioBaseCotApoor;
            Row["RiesgoPuesto"] = Nomina.RiesgoPuesto;
            Row["SalarioDiarioIntegrado"] = Nomina.SalarioDiarioIntegrado;
            Row["DiasHorasExtra"] = "0";
            Row["HorasExtra"] = "0";
            Row["ImportePagadoHorasExtra"] = "0";
            Row["HorasExtra"] = "0";
            Row["TipoHorasExtra"] = "0";
            Row["DescuentoIncapacidad"] = "0";
            Row["DiasIncapacidad"] = "0";
            Row["TipoIncapacidad"] = "0";

            // The caller adds the returned row to its table, and this method adds nothing itself.
            return Row;
        }

        #endregion
    }
}
