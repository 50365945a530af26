/*
 * Turns the payroll complements read from a voucher file into DataTables, one table per
 * complement, with one row per movement. GetNomina12BookDataSet_List walks each complement's
 * subcontracting entries, deductions, perceptions with their overtime, retirement and separation
 * data, other payments and incapacities, and most rows get a TipoMovimiento letter. Every row is
 * first seeded by FillRowInfoNomina12 with the columns shared by the whole receipt: payroll dates,
 * issuer and employee data, voucher and recipient address data, totals and a payroll key. The
 * caller then overwrites the movement-specific columns, so FillRowInfoNomina12 must run before
 * those assignments.
 */
using System;
using System.Data;
using System.Collections.Generic;
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
		/// <summary>
		/// Returns only tables that received at least one row, in complement order. Any exception
		/// while loading or filling makes the whole method return null instead of a partial list,
		/// so callers must check for null as well as for an empty list.
		/// </summary>
		public List<DataTable> GetNomina12BookDataSet_List(string FileName, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante, String UUID)
		{
			List<DataTable> NominaDataTable_List = new List<DataTable>();
			try
			{
				// Counter for table names. It advances for every complement, including ones whose
				// table is later dropped, so names can skip numbers: if the second of three
				// complements yields no rows, the list holds gRecibos1 and gRecibos3.
				int i = 0;
				foreach (CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina in CreateNomina12Object_List(FileName, Comprobante))
				{
					i++;

					// Each complement gets a fresh table from the gRecibos schema, so rows of
					// different complements never share a table.
					DataTable NominaRow = CLS_SchemaTables.gRecibos();
					NominaRow.TableName = "gRecibos" + i;

					// Subcontracting rows carry only the shared columns plus the subcontractor's
					// RFC and time percentage. No TipoMovimiento or Procesado is set here, so
					// those columns keep the value a new row starts with.
					if (Nomina.Receptor.SubContrataciones != null)
					{
						foreach (CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity SubContratacion in Nomina.Receptor.SubContrataciones)
						{
							DataRow SubrowItem = NominaRow.NewRow();
							SubrowItem = FillRowInfoNomina12(Comprobante, Nomina, NominaRow.NewRow(), UUID);
							SubrowItem["SubRFCLabora"] = SubContratacion.RfcLabora;
							SubrowItem["SubPorcentajeTiempo"] = SubContratacion.PorcentajeTiempo;
							NominaRow.Rows.Add(SubrowItem);
						}
					}

					// Deductions become 'D' rows with the amount in DeduccionImporte, while
					// perceptions use the exempt and taxed amount columns instead.
					if (Nomina.Deducciones != null && Nomina.Deducciones.Deducciones.Count > 0)
					{
						foreach (CFDLib.Entities.Complementos.Nomina12.DeduccionEntity Deduccion in Nomina.Deducciones.Deducciones)
						{
							DataRow rowItem = NominaRow.NewRow();
							rowItem = FillRowInfoNomina12(Comprobante, Nomina, NominaRow.NewRow(), UUID);
							rowItem["TipoMovimiento"] = "D";
							rowItem["TipoPercepcion_Deduccion"] = Deduccion.TipoDeduccion;
							rowItem["Clave"] = Deduccion.Clave;
							rowItem["Concepto"] = Deduccion.Concepto;
							rowItem["DeduccionImporte"] = Deduccion.Importe;
							rowItem["Procesado"] = 1;
							NominaRow.Rows.Add(rowItem);
						}
					}

					// The Count check also gates the 'J' and 'S' rows below. A complement with
					// retirement or separation data but an empty perception list produces neither
					// row.
					if (Nomina.Percepciones != null && Nomina.Percepciones.Percepciones.Count > 0)
					{
						foreach (CFDLib.Entities.Complementos.Nomina12.PercepcionEntity Percepcion in Nomina.Percepciones.Percepciones)
						{
							DataRow rowItem = NominaRow.NewRow();
							rowItem = FillRowInfoNomina12(Comprobante, Nomina, NominaRow.NewRow(), UUID);
							rowItem["TipoMovimiento"] = "P";
							rowItem["TipoPercepcion_Deduccion"] = Percepcion.TipoPercepcion;
							rowItem["Clave"] = Percepcion.Clave;
							rowItem["Concepto"] = Percepcion.Concepto;
							rowItem["ImporteExento"] = Percepcion.ImporteExento;
							rowItem["ImporteGravado"] = Percepcion.ImporteGravado;
							rowItem["Procesado"] = 1;

							// Share values are copied only when the perception has stock or title
							// data; otherwise those columns keep their new-row value.
							if (Percepcion.AccionesOTitulos != null)
							{
								rowItem["AccionValorMercado"] = Percepcion.AccionesOTitulos.ValorMercado;
								rowItem["AccionPrecioAlOtorgarse"] = Percepcion.AccionesOTitulos.PrecioAlOtorgarse;
							}

							NominaRow.Rows.Add(rowItem);

							// Each overtime entry becomes an 'H' row added right after its 'P'
							// row. It repeats the parent perception's type, key, concept and both
							// amounts alongside the days, hours type, hours and paid amount. For a
							// first perception with two overtime entries plus retirement and
							// separation data, the order is P, H, H, J, S, then the next
							// perception's P.
							if (Percepcion.HorasExtra != null)
							{
								foreach (CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity HorasExtra in Percepcion.HorasExtra)
								{
									DataRow HErowItem = NominaRow.NewRow();
									HErowItem = FillRowInfoNomina12(Comprobante, Nomina, NominaRow.NewRow(), UUID);
									HErowItem["TipoPercepcion_Deduccion"] = Percepcion.TipoPercepcion;
									HErowItem["Clave"] = Percepcion.Clave;
									HErowItem["Concepto"] = Percepcion.Concepto;
									HErowItem["ImporteExento"] = Percepcion.ImporteExento;
									HErowItem["ImporteGravado"] = Percepcion.ImporteGravado;
									HErowItem["Procesado"] = 1;
									HErowItem["TipoMovimiento"] = "H";
									HErowItem["DiasHorasExtra"] = HorasExtra.Dias;
									HErowItem["TipoHorasExtra"] = HorasExtra.TipoHoras;
									HErowItem["HorasExtra"] = HorasExtra.HorasExtra;
									HErowItem["ImportePagadoHorasExtra"] = HorasExtra.ImportePagado;
									NominaRow.Rows.Add(HErowItem);
								}
							}

							// This block sits inside the perception loop, so the "J" row is added
							// only while handling the first perception, once per complement.
							if (Nomina.Percepciones.JubilacionPensionRetiro != null && ReferenceEquals(Percepcion, Nomina.Percepciones.Percepciones[0]))
							{
								DataRow JubilacionrowItem = NominaRow.NewRow();
								JubilacionrowItem = FillRowInfoNomina12(Comprobante, Nomina, NominaRow.NewRow(), UUID);
								JubilacionrowItem["TipoMovimiento"] = "J";
								JubilacionrowItem["JubTotalPagado"] = Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion;
								JubilacionrowItem["JubTotalParcialidad"] = Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.TotalParcialidad;
								JubilacionrowItem["JubMontoDiario"] = Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.MontoDiario;
								JubilacionrowItem["JubIngresoAcumulable"] = Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.IngresoAcumulable;
								JubilacionrowItem["JubIngresoNoAcumulable"] = Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable == 0 ? 0 : Nomina.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable;
								NominaRow.Rows.Add(JubilacionrowItem);

							}

							// Same placement as the retirement block: one "S" row is added per
							// complement, while handling the first perception.
							if (Nomina.Percepciones.SeparacionIndemnizacion != null && ReferenceEquals(Percepcion, Nomina.Percepciones.Percepciones[0]))
							{
								DataRow SepracionIndemnowItem = NominaRow.NewRow();
								SepracionIndemnowItem = FillRowInfoNomina12(Comprobante, Nomina, NominaRow.NewRow(), UUID);
								SepracionIndemnowItem["TipoMovimiento"] = "S";
								SepracionIndemnowItem["SepTotalPagado"] = Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.TotalPagado;
								SepracionIndemnowItem["SepNumAniosServicio"] = Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.NumAñosServicio;
								SepracionIndemnowItem["SepUltimoSueldoMensOrd"] = Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd;
								SepracionIndemnowItem["SepIngresoAcumulable"] = Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.IngresoAcumulable;
								SepracionIndemnowItem["SepIngresoNoAcumulable"] = Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable == 0 ? 0 : Nomina.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable;
								NominaRow.Rows.Add(SepracionIndemnowItem);

							}

						}
					}

					// Other payments become 'O' rows. The employment-subsidy and
					// balance-compensation columns are filled only when the matching sub-element
					// is present.
					if (Nomina.OtrosPagos != null && Nomina.OtrosPagos.Count > 0)
					{
						foreach (CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity OtroPago in Nomina.OtrosPagos)
						{
							DataRow rowItem = NominaRow.NewRow();
							rowItem = FillRowInfoNomina12(Comprobante, Nomina, NominaRow.NewRow(), UUID);
							rowItem["TipoMovimiento"] = "O";
							rowItem["TipoOtroPago"] = OtroPago.TipoOtroPago;
							rowItem["OtroPagoClave"] = OtroPago.Clave;
							rowItem["OtroPagoConcepto"] = OtroPago.Concepto;
							rowItem["OtroPagoImporte"] = OtroPago.Importe;
							rowItem["Procesado"] = 1;

							if (OtroPago.SubsidioAlEmpleo != null)
							{
								rowItem["OtroPagoSubsidioCausado"] = OtroPago.SubsidioAlEmpleo.SubsidioCausado;
							}
							if (OtroPago.CompensacionSaldosAFavor != null)
							{
								rowItem["CompensacionAnio"] = OtroPago.CompensacionSaldosAFavor.Año;
								rowItem["CompensacionRemanenteSalFav"] = OtroPago.CompensacionSaldosAFavor.RemanenteSalFav;
								rowItem["CompensacionSaldoAFavor"] = OtroPago.CompensacionSaldosAFavor.SaldoAFavor;
							}

							NominaRow.Rows.Add(rowItem);
						}
					}

					// Incapacities become 'I' rows, overwriting the '0' defaults that
					// FillRowInfoNomina12 put in DiasIncapacidad and TipoIncapacidad. The amount
					// goes to ImporteMonetario, leaving DescuentoIncapacidad at '0'.
					if (Nomina.Incapacidades != null && Nomina.Incapacidades.Count > 0)
					{
						foreach (CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity Incapacidad in Nomina.Incapacidades)
						{
							DataRow rowItem = NominaRow.NewRow();
							rowItem = FillRowInfoNomina12(Comprobante, Nomina, NominaRow.NewRow(), UUID);
							rowItem["TipoMovimiento"] = "I";
							rowItem["DiasIncapacidad"] = Incapacidad.DiasIncapacidad;
							rowItem["TipoIncapacidad"] = Incapacidad.TipoIncapacidad;
							rowItem["ImporteMonetario"] = Incapacidad.ImporteMonetario;
							rowItem["Procesado"] = 1;
							NominaRow.Rows.Add(rowItem);
						}
					}

					// A complement that produced no rows at all is left out of the result.
					if (NominaRow.Rows.Count > 0)
					{
						NominaDataTable_List.Add(NominaRow);
					}
				}

				return NominaDataTable_List;
			}
			catch (Exception)
			{
				return null;
			}
		}
		/// <summary>
		/// Fills the receipt-level columns of the given row and returns that same row. Rows built
		/// from the same complement therefore repeat identical header values and the same
		/// ClaveNomina, differing only in the columns the caller sets afterwards.
		/// </summary>
		private DataRow FillRowInfoNomina12(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante Comprobante, CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina, DataRow Row, string UUID)
		{
			Row["Version"] = Nomina.Version;
			Row["TipoNomina"] = Nomina.TipoNomina;
			// Dates before 1753 are replaced by 1 January 1754. An unset DateTime, whose year is
			// 1, lands here, as does FechaInicioRelLaboral below.
			Row["FechaPago"] = Nomina.FechaPago.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaPago;
			Row["FechaInicialPago"] = Nomina.FechaInicialPago.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaInicialPago;
			Row["FechaFinalPago"] = Nomina.FechaFinalPago.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.FechaFinalPago;
			Row["NumDiasPagados"] = Nomina.NumDiasPagados;
			if (Nomina.Emisor != null)
			{
				// A missing string is stored as DBNull.Value.ToString(), which is an empty string,
				// not a database null. Only the branches for an absent Emisor or Receptor store
				// real DBNull values.
				Row["EmisorCurp"] = Nomina.Emisor.Curp == null ? System.DBNull.Value.ToString() : Nomina.Emisor.Curp;
				Row["RegistroPatronal"] = Nomina.Emisor.RegistroPatronal == null ? System.DBNull.Value.ToString() : Nomina.Emisor.RegistroPatronal;
				Row["RfcPatronOrigen"] = Nomina.Emisor.RfcPatronOrigen == null ? System.DBNull.Value.ToString() : Nomina.Emisor.RfcPatronOrigen;

				if (Nomina.Emisor.EntidadSNCF != null)
				{
					Row["OrigenRecurso"] = Nomina.Emisor.EntidadSNCF.OrigenRecurso == null ? System.DBNull.Value.ToString() : Nomina.Emisor.EntidadSNCF.OrigenRecurso;
					// A zero own-resource amount is stored as DBNull, so zero and absent cannot be
					// told apart afterwards.
					Row["MontoRecursoPropio"] = Nomina.Emisor.EntidadSNCF.MontoRecursoPropio == 0 ? (object)System.DBNull.Value : Nomina.Emisor.EntidadSNCF.MontoRecursoPropio;
				}
				else
				{
					Row["OrigenRecurso"] = System.DBNull.Value;
					Row["MontoRecursoPropio"] = System.DBNull.Value;
				}
			}
			else
			{
				Row["EmisorCurp"] = System.DBNull.Value;
				Row["RegistroPatronal"] = System.DBNull.Value;
				Row["RfcPatronOrigen"] = System.DBNull.Value;
				Row["OrigenRecurso"] = System.DBNull.Value;
				Row["MontoRecursoPropio"] = System.DBNull.Value;
			}

			if (Nomina.Receptor != null)
			{
				Row["CURP"] = Nomina.Receptor.Curp == null ? System.DBNull.Value.ToString() : Nomina.Receptor.Curp;
				Row["NumSeguridadSocial"] = Nomina.Receptor.NumSeguridadSocial == null ? System.DBNull.Value.ToString() : Nomina.Receptor.NumSeguridadSocial;
				Row["FechaInicioRelLaboral"] = Nomina.Receptor.FechaInicioRelLaboral.Year < 1753 ? new DateTime(1754, 1, 1) : Nomina.Receptor.FechaInicioRelLaboral;
				Row["Antiguedad"] = Nomina.Receptor.Antigüedad == null ? System.DBNull.Value.ToString() : Nomina.Receptor.Antigüedad;
				Row["TipoContrato"] = Nomina.Receptor.TipoContrato == null ? System.DBNull.Value.ToString() : Nomina.Receptor.TipoContrato;
				Row["Sindicalizado"] = Nomina.Receptor.Sindicalizado == null ? System.DBNull.Value.ToString() : Nomina.Receptor.Sindicalizado;
				Row["TipoJornada"] = Nomina.Receptor.TipoJornada == null ? System.DBNull.Value.ToString() : Nomina.Receptor.TipoJornada;
				Row["TipoRegimen"] = Nomina.Receptor.TipoRegimen == null ? System.DBNull.Value.ToString() : Nomina.Receptor.TipoRegimen;
				Row["NumEmpleado"] = Nomina.Receptor.NumEmpleado == null ? System.DBNull.Value.ToString() : Nomina.Receptor.NumEmpleado;
				Row["Departamento"] = Nomina.Receptor.Departamento == null ? System.DBNull.Value.ToString() : Nomina.Receptor.Departamento;
				// Only the job title is passed through LORVAVEX.EVRERA.Funciones.sqlEscape before
				// being stored; the other employee strings go in unchanged.
				Row["Puesto"] = Nomina.Receptor.Puesto == null ? System.DBNull.Value.ToString() : LORVAVEX.EVRERA.Funciones.sqlEscape(Nomina.Receptor.Puesto);
				Row["RiesgoPuesto"] = Nomina.Receptor.RiesgoPuesto == null ? System.DBNull.Value.ToString() : Nomina.Receptor.RiesgoPuesto;
				Row["PeriodicidadPago"] = Nomina.Receptor.PeriodicidadPago == null ? System.DBNull.Value.ToString() : Nomina.Receptor.PeriodicidadPago;
				Row["Banco"] = Nomina.Receptor.Banco == null ? System.DBNull.Value.ToString() : Nomina.Receptor.Banco;
				Row["CuentaBancaria"] = Nomina.Receptor.CuentaBancaria == null ? System.DBNull.Value.ToString() : Nomina.Receptor.CuentaBancaria;
				Row["SalarioBaseCotApor"] = Nomina.Receptor.SalarioBaseCotApor == 0 ? 0 : Nomina.Receptor.SalarioBaseCotApor;
				Row["SalarioDiarioIntegrado"] = Nomina.Receptor.SalarioDiarioIntegrado == 0 ? 0 : Nomina.Receptor.SalarioDiarioIntegrado;
				Row["ClaveEntFed"] = Nomina.Receptor.ClaveEntFed == null ? System.DBNull.Value.ToString() : Nomina.Receptor.ClaveEntFed;
			}
			else
			{
				Row["CURP"] = System.DBNull.Value;
				Row["NumSeguridadSocial"] = System.DBNull.Value;
				Row["FechaInicioRelLaboral"] = System.DBNull.Value;
				Row["Antiguedad"] = System.DBNull.Value;
				Row["TipoContrato"] = System.DBNull.Value;
				Row["Sindicalizado"] = System.DBNull.Value;
				Row["TipoJornada"] = System.DBNull.Value;
				Row["TipoRegimen"] = System.DBNull.Value;
				Row["NumEmpleado"] = System.DBNull.Value;
				Row["Departamento"] = System.DBNull.Value;
				Row["Puesto"] = System.DBNull.Value;
				Row["RiesgoPuesto"] = System.DBNull.Value;
				Row["PeriodicidadPago"] = System.DBNull.Value;
				Row["Banco"] = System.DBNull.Value;
				Row["CuentaBancaria"] = System.DBNull.Value;
				Row["SalarioBaseCotApor"] = System.DBNull.Value;
				Row["SalarioDiarioIntegrado"] = System.DBNull.Value;
				Row["ClaveEntFed"] = System.DBNull.Value;
				// The subcontracting columns are cleared only in this branch. With a Receptor
				// present they are left for the caller to set.
				Row["SubRFCLabora"] = System.DBNull.Value;
				Row["SubPorcentajeTiempo"] = System.DBNull.Value;
			}

			// Series_Folios joins serie and folio with no separator, so serie A and folio 123 give
			// A123.
			Row["Series_Folios"] = Comprobante.serie + Comprobante.folio;
			Row["Folio"] = Comprobante.folio;
			Row["Serie"] = Comprobante.serie;
			Row["Sucursal"] = 1;

			Row["Moneda"] = Comprobante.Moneda;

			double dblTest_TipoCambio;
			// The exchange rate is written only when its text parses as a double; otherwise
			// TipodeCambio keeps its new-row value.
			if (Comprobante.TipoCambio != null && !String.IsNullOrEmpty(Comprobante.TipoCambio.ToString()) && double.TryParse(Comprobante.TipoCambio.ToString(), out dblTest_TipoCambio))
			{
				Row["TipodeCambio"] = Convert.ToDouble(Comprobante.TipoCambio);
			}

			Row["NoControl"] = System.DBNull.Value;
			Row["MetodoPago"] = Comprobante.metodoDePago;
			Row["CondicionesDePago"] = Comprobante.condicionesDePago;
			Row["FormaPago"] = Comprobante.formaDePago;
			// Comprobante.Receptor and its Domicilio are dereferenced without checks. A voucher
			// lacking them makes this throw, and the caller's catch turns that into a null result.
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
			Row["Email"] = System.DBNull.Value;
			// Totals come from the complement, not from the voucher. With 10,000 in perceptions,
			// 500 in other payments and 1,500 in deductions, Subtotal is 10,500 and Total is
			// 9,000.
			Row["Subtotal"] = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos;
			Row["IVAImporte"] = System.DBNull.Value;
			Row["ErrorMessage"] = "Importado OK";
			Row["Total"] = (Nomina.TotalPercepciones + Nomina.TotalOtrosPagos) - Nomina.TotalDeducciones;
			// Takes the description of the first concept, so the voucher must contain at least
			// one.
			Row["ConceptoPago"] = Comprobante.Conceptos[0].descripcion;
			// Must stay after the RFC, NumEmpleado and ConceptoPago assignments because it reads
			// those values back from the row, trimmed. With no Receptor, NumEmpleado is DBNull and
			// contributes an empty string.
			Row["ClaveNomina"] = CrearClaveNomina(Row["RFC"].ToString(). Trim(), Row["NumEmpleado"].ToString().Trim(), Nomina.FechaInicialPago, Nomina.FechaFinalPago, Row["ConceptoPago"].ToString().Trim(), UUID);
			// Overtime and incapacity columns start as the string '0' on every row; only 'H' and
			// 'I' rows overwrite them afterwards.
			Row["DiasHorasExtra"] = "0";
			Row["HorasExtra"] = "0";
			Row["ImportePagadoHorasExtra"] = "0";
			Row["HorasExtra"] = "0";
			Row["TipoHorasExtra"] = "0";
			Row["DescuentoIncapacidad"] = "0";
			Row["DiasIncapacidad"] = "0";
			Row["TipoIncapacidad"] = "0";
			return Row;
		}
	}
}
