/*
 * Clones one document already held in the data tables under new master and voucher numbers and a
 * new UUID, together with its dependent rows. InsertGenericDOC walks the tables from parent to
 * child, works out each new key and hands it to CopyRow. CopyRow selects the source rows with a
 * filter, copies every column and then overwrites the columns named in a dictionary. Child rows
 * are found through the old keys and relinked to the new ones, so a parent's new key must be known
 * before its children are copied.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
	public partial class CLS_LoaderDataSet
	{
		public enum ImportType
		{
			WebService = 0,
			Scrapping = 1
		}
		public struct ConfigImport
		{
			public bool Clients { get; set; }
			public bool Suppliers { get; set; }
			public bool Employees { get; set; }
			public bool Products { get; set; }
			public bool ProductSuppliers { get; set; }
			public bool ProductEmployees { get; set; }
			public bool KeepFiles { get; set; }
			public bool Overwrite { get; set; }
			public ImportType TypeImport { get; set; }
			public string FolderErrorsDefault { get; set; }
			public string IdSolicitud { get; set; }

		}

		/// <summary>
		/// IdMaestra and IdComprobante name the source rows, and each copy gets the next number: 5
		/// and 12 give copies numbered 6 and 13. Nomina and Pago choose which extra header fields
		/// replace the copied values.
		/// </summary>
		public void InsertGenericDOC(ref int IdMaestra, ref int IdComprobante, string UUID, string UUIDGeneric, bool Nomina, double subtotalNomina, double totalNomina, double descuentoNomina, string ClaveNomina, string TipoNomina, bool Pago, DateTime FechaPago, decimal MontoPago, string VersionPago, string Periodicidad, string sFechaPago)
		{
			try
			{
				var Values = new Dictionary<string, string>();
				var Values2 = new Dictionary<string, string>();
				var Values3 = new Dictionary<string, string>();
				var Values4 = new Dictionary<string, string>();
				var Values5 = new Dictionary<string, string>();
				var Values6 = new Dictionary<string, string>();
				var Values7 = new Dictionary<string, string>();
				var Values8 = new Dictionary<string, string>();
				var Values9 = new Dictionary<string, string>();
				var Values10 = new Dictionary<string, string>();
				var Values11 = new Dictionary<string, string>();
				var Values12 = new Dictionary<string, string>();
				var Values13 = new Dictionary<string, string>();
				var Values16 = new Dictionary<string, string>();
				// The method works on local copies, and the ref arguments are written only at the
				// end. If a step throws, the caller's counters stay unchanged, but any rows
				// already added remain.
				int iIdMaestra = IdMaestra;
				int iIdComprobante = IdComprobante;
				iIdMaestra++;
				if (Nomina)
				{
					Values.Add("Subtotal", subtotalNomina.ToString());
					Values.Add("Total", totalNomina.ToString());
					Values.Add("Descuento", descuentoNomina.ToString());
					Values.Add("ClaveNomina", ClaveNomina.ToString());
					Values.Add("TipoNomina", TipoNomina.ToString());
					Values.Add("PeriodicidadPago", Periodicidad.ToString());
					Values.Add("FechaPago", sFechaPago.ToString());
					Values.Add("Xml", "");
				}
				if (Pago)
				{
					// Only version 2.0 payments copy totals rows. These are matched on OperacionId
					// equal to the old master number and get NUM_DOC values counted up from the
					// table's current row count.
					if (VersionPago == "2.0")
					{
						var iRowTotales = data.Tables["ComplementosPagosTotales"].Rows.Count;
						Values16.Add("OperacionId", iIdMaestra.ToString());
						CopyRow("ComplementosPagosTotales", iRowTotales, "NUM_DOC", Values16, "OperacionId", IdMaestra.ToString(), "NUMERO");
					}
					Values.Add("FechaPago", FechaPago.ToString());
					Values.Add("MontoPago", MontoPago.ToString());
					Values.Add("Xml", "");
				}
				Values.Add("UUID", UUIDGeneric);
				Values.Add("NUM_DOC", iIdMaestra.ToString());
				// IdTable is the old master number, so CopyRow first writes it into NUM_DOC. The
				// Values entry applied afterwards replaces it with the new number, e.g. 5 becomes
				// 6.
				CopyRow("gMaestra", IdMaestra, "NUM_DOC", Values, "NUM_DOC", IdMaestra.ToString(), "NUMERO");
				iIdComprobante++;
				if (Nomina)
				{
					Values2.Add("Subtotal", subtotalNomina.ToString());
					Values2.Add("Total", totalNomina.ToString());
				}
				Values2.Add("UUID", UUIDGeneric);
				Values2.Add("NUM_DOC", iIdComprobante.ToString());
				Values2.Add("IdgMaestra", iIdMaestra.ToString());
				// IdgMaestra points the new voucher header at the new master row.
				CopyRow("gComprobanteENC", IdComprobante, "NUM_DOC", Values2, "NUM_DOC", IdComprobante.ToString(), "NUMERO");
				// The voucher number is numeric, so the filter leaves it unquoted.
				var Rows = data.Tables["gComprobanteDET"].Select(string.Format("{0}={1}", "NUM_DOC", IdComprobante));
				if (Rows != null && Rows.Length>0)
				{
					foreach (var Row in Rows)
					{
						// Each detail line gets a fresh GUID so its product taxes can be relinked
						// to it. Values3 and Values4 are refilled through the indexer on every
						// pass, so reusing them does not throw.
						var newClaveGuidDet = Guid.NewGuid();
						var sClaveGuidDetOld = Row["ClaveGuidDet"].ToString();
						Values3["NUM_DOC"] = iIdComprobante.ToString();
						Values3["ClaveGuidDet"] = newClaveGuidDet.ToString();
						// IdTable 0 skips renumbering, so the detail NUM_DOC comes only from
						// Values3.
						CopyRow("gComprobanteDET", 0, "", Values3, "ClaveGuidDet", sClaveGuidDetOld, "TEXTO");
						var iRowImpuestosProducto = data.Tables["ImpuestoProducto"].Rows.Count;
						Values4["ClaveGuidDet"] = newClaveGuidDet.ToString();
						// Product tax rows that share the old GUID are numbered from the current
						// count. With 40 rows and 2 matches, they get NUM_DOC 40 and 41.
						CopyRow("ImpuestoProducto", iRowImpuestosProducto, "NUM_DOC", Values4, "ClaveGuidDet", sClaveGuidDetOld, "TEXTO");
					}
				}
				var iRowImpuestosTrasladosProducto = data.Tables["ImpuestosTraslados"].Rows.Count;
				Values5.Add("IdComprobante", iIdMaestra.ToString());
				CopyRow("ImpuestosTraslados", iRowImpuestosTrasladosProducto, "NUM_DOC", Values5, "IdComprobante", IdMaestra.ToString(), "NUMERO");
				var iRowImpuestosRetenidosProducto = data.Tables["ImpuestosRetenciones"].Rows.Count;
				Values6.Add("IdComprobante", iIdMaestra.ToString());
				CopyRow("ImpuestosRetenciones", iRowImpuestosRetenidosProducto, "NUM_DOC", Values6, "IdComprobante", IdMaestra.ToString(), "NUMERO");
				var iRowAddenda = data.Tables["AddendaNumOrden"].Rows.Count;
				Values7.Add("UUID", UUIDGeneric);
				// Addenda rows are matched by the original UUID as quoted text and get the new
				// UUID.
				CopyRow("AddendaNumOrden", iRowAddenda, "NUM_DOC", Values7, "UUID", UUID, "TEXTO");
				var rowsValesDespensaENC = data.Tables["ValesDeDespensaENC"].Select(string.Format("{0}='{1}'", "UUID", UUID));
				if (rowsValesDespensaENC != null && rowsValesDespensaENC.Length>0)
				{
					// The counter is raised before each copy, so with 10 rows the first copied
					// header gets 11. Its DET rows carry the header's NUM_DOC, so they are copied
					// with that same new number.
					var iRowValesDespensaENC = data.Tables["ValesDeDespensaENC"].Rows.Count;
					foreach (var rowValesDespensaENC in rowsValesDespensaENC)
					{
						iRowValesDespensaENC++;
						int iNumdoc = Convert.ToInt32(rowValesDespensaENC["NUM_DOC"]);
						Values8["NUM_DOC"] = iRowValesDespensaENC.ToString();
						Values8["UUID"] = UUIDGeneric;
						CopyRow("ValesDeDespensaENC", 0, "", Values8, "NUM_DOC", iNumdoc.ToString(), "NUMERO");
						Values9["NUM_DOC"] = iRowValesDespensaENC.ToString();
						CopyRow("ValesDeDespensaDET", 0, "", Values9, "NUM_DOC", iNumdoc.ToString(), "NUMERO");
					}
				}
				//Complementos
				var Rows3 = data.Tables["ComercioExterior"].Select(string.Format("{0}={1}", "OperacionId", IdMaestra));
				if (Rows3 != null && Rows3.Length > 0)
				{
					// Foreign trade rows use the same counting, and each copy is linked to the new
					// master through OperacionId.
					var iRowComercioExterior = data.Tables["ComercioExterior"].Rows.Count;
					foreach (var Row3 in Rows3)
					{
						iRowComercioExterior++;
						int iRowComercioExteriorOld = Convert.ToInt32(Row3["NUM_DOC"]);
						Values10["NUM_DOC"] = iRowComercioExterior.ToString();
						Values10["OperacionId"] = iIdMaestra.ToString();
						CopyRow("ComercioExterior", 0, "", Values10, "NUM_DOC", iRowComercioExteriorOld.ToString(), "NUMERO");
						// Goods rows store their parent's NUM_DOC in OperacionId, so they are
						// found by the old parent number and given the new one.
						var Rows4 = data.Tables["ComercioExteriorMercancia"].Select(string.Format("{0}={1}", "OperacionId", iRowComercioExteriorOld));
						if (Rows4 != null && Rows4.Length>0)
						{
							var iRowComercioExteriorMercancia = data.Tables["ComercioExteriorMercancia"].Rows.Count;
							foreach (var Row4 in Rows4)
							{
								iRowComercioExteriorMercancia++;
								int iRowComercioExteriorMercanciaOld = Convert.ToInt32(Row4["NUM_DOC"]);
								Values11["NUM_DOC"] = iRowComercioExteriorMercancia.ToString();
								Values11["OperacionId"] = iRowComercioExterior.ToString();
								CopyRow("ComercioExteriorMercancia", 0, "", Values11, "NUM_DOC", iRowComercioExteriorMercanciaOld.ToString(), "NUMERO");
								var iRowMercanciaDescripcionEspecifica = data.Tables["MercanciaDescripcionEspecifica"].Rows.Count;
								Values12["OperacionId"] = iRowComercioExteriorMercancia.ToString();
								// Specific description rows follow their goods row the same way,
								// one level further down.
								CopyRow("MercanciaDescripcionEspecifica", iRowMercanciaDescripcionEspecifica, "NUM_DOC", Values12, "OperacionId", iRowComercioExteriorMercanciaOld.ToString(), "NUMERO");
							}
						}
					}
				}
				Values13.Add("UUID", UUIDGeneric);
				var iRowEstadoDeCuentaCombustible = data.Tables["EstadoDeCuentaCombustible"].Rows.Count;
				// Fuel statement rows are matched by the original UUID and take the new one.
				CopyRow("EstadoDeCuentaCombustible", iRowEstadoDeCuentaCombustible, "NUM_DOC", Values13, "UUID", UUID, "TEXTO");
				IdMaestra = iIdMaestra;
				IdComprobante = iIdComprobante;
			}
			catch (Exception ex)
			{
				// The new exception carries only the message, prefixed with the method name.
				throw new Exception("InsertGenericDOC: " + ex.Message);
			}
		}
		/// <summary>
		/// TEXTO and FECHA wrap ValueField in single quotes, while NUMERO leaves it bare. The value
		/// goes into the filter expression unchanged.
		/// </summary>
		private void CopyRow(string Table, int IdTable, string FieldId, Dictionary<string, string> Param, string ConditionField, string ValueField, string TypeField)
		{
			try
			{
				string strNumDoc = "";
				if (TypeField.ToUpper()== "TEXTO" || TypeField.ToUpper() == "FECHA")
				{
					strNumDoc = ConditionField+"='" + ValueField + "'";
				}
				else if (TypeField.ToUpper() == "NUMERO")
				{
					strNumDoc = ConditionField + "=" + ValueField;
				}
				// Select returns an array built before any copy is added, so the new rows are not
				// revisited during this call.
				DataRow[] rows = data.Tables[Table].Select(strNumDoc).ToArray();
				if (rows != null && rows.Length > 0)
				{
					foreach (var row in rows)
					{
						DataRow newRow = data.Tables[Table].NewRow();
						newRow.ItemArray = row.ItemArray;
						// IdTable is a by-value parameter that rises once per copied row. Callers
						// therefore pass the table's row count again on each call.
						if (IdTable>0 && !string.IsNullOrEmpty(FieldId))
						{
							newRow[FieldId] = IdTable++;
						}
						foreach (var Param1 in Param)
						{
							// The Param values are applied after the numbering, so a key that also
							// appears in Param overrides the NUM_DOC just assigned.
							newRow[Param1.Key.ToString()] = Param1.Value.ToString();
						}
						data.Tables[Table].Rows.Add(newRow);

					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message);
			}
		}

		
	}
}
