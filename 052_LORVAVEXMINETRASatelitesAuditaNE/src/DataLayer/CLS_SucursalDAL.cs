/*
 * Reads the branch records of the "Aud_Sucursales" book and maps each row into a CLS_SucursalInfo.
 * GetSucursalesTable asks CLS_MAESTRA, using this instance's connection string, for the book's
 * physical header table and selects its rows with num_doc above zero. GetSucursales converts those
 * rows into entities. ConnectionString must be set before either method runs, either by the
 * constructor from configuration or by the caller.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
	public class CLS_SucursalDAL
	{
		/// <summary>
		/// Book name given to CLS_MAESTRA.GetHeaderTableName to find the physical table that holds
		/// the branches.
		/// </summary>
		public const string m_BookNamePrefix = "Aud_Sucursales";

		public string ConnectionString { get; set; }

		private string TableName = string.Empty;

		public CLS_SucursalDAL()
		{
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
		}

		public List<CLS_SucursalInfo> GetSucursales()
		{
			try
			{
				List<CLS_SucursalInfo> sucursales;
                CLS_SucursalInfo sucursal;
				DataTable table = GetSucursalesTable();
				// The list is created before the row check, so a null or empty table yields an
				// empty list, not null.
				sucursales = new List<CLS_SucursalInfo>();
				if (table != null && table.Rows.Count > 0)
				{
					foreach (DataRow row in table.Rows)
					{
						sucursal = new CLS_SucursalInfo();

						// Columns are read by name, so a column missing from the header table
						// throws, and the catch rethrows it. A NULL text column comes back as
						// DBNull, whose ToString gives an empty string. A NULL num_doc makes
						// Convert.ToInt32 throw.
						sucursal.Id = row["num_doc"] != null ? Convert.ToInt32(row["num_doc"]) : 0;
						sucursal.Nombre = row["Nombre"] != null ? row["Nombre"].ToString() : "";
						sucursal.RFC = row["Rfc"] != null ? row["Rfc"].ToString() : "";
						sucursal.Calle = row["Calle"] != null ? row["Calle"].ToString() : "";
						sucursal.NoExterior = row["NoExterior"] != null ? row["NoExterior"].ToString() : "";
						sucursal.NoInterior = row["NoInterior"] != null ? row["NoInterior"].ToString() : "";
						sucursal.Colonia = row["Colonia"] != null ? row["Colonia"].ToString() : "";
						sucursal.Referencia = row["Referencia"] != null ? row["Referencia"].ToString() : "";
						sucursal.Localidad = row["Localidad"] != null ? row["Localidad"].ToString() : "";
						sucursal.Municipio = row["Municipio"] != null ? row["Municipio"].ToString() : "";
						sucursal.Estado = row["Estado"] != null ? row["Estado"].ToString() : "";
						sucursal.Pais = row["Pais"] != null ? row["Pais"].ToString() : "";
						sucursal.CodigoPostal = row["CodigoPostal"] != null ? row["CodigoPostal"].ToString() : "";
						sucursal.Telefono = row["Telefono"] != null ? row["Telefono"].ToString() : "";
						sucursal.LugarExpedicion = row["LugarExpedicion"] != null ? row["LugarExpedicion"].ToString() : "";
						sucursales.Add(sucursal);
					}
				}
				return sucursales;
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}
		public DataTable GetSucursalesTable()
		{
			try
			{
                // The lookup object is given this instance's connection string, so the table name
                // resolves against the same database the query runs on.
                CLS_MAESTRA MaestraDAL = new CLS_MAESTRA
                {
                    ConnectionString = ConnectionString
                };

                string HeaderTableName = MaestraDAL.GetHeaderTableName(CLS_SucursalDAL.m_BookNamePrefix);

                // Rows with num_doc of zero or below are excluded. In its own table,
                // CLS_ValesDeDespensa_DAL.Delete marks a row removed by negating NUM_DOC.
                return SqlHelper.ExecuteDatatable(string.Format("select * from {0} where (num_doc>0)", HeaderTableName), ConnectionString);
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}
	}
}
