/*
 * Loads every live branch row from the "Aud_Sucursales" book and maps each one to a
 * CLS_SucursalInfo object. GetSucursales calls GetSucursalesTable, which resolves the table name
 * through CLS_MAESTRA and selects rows with num_doc > 0, with no active-flag filter. The row's
 * columns are then copied one by one into a new object. ConnectionString comes from CONFIG when
 * that setting is non-empty; otherwise it must be set before calling.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common;


using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

using System.Data.SqlClient;

using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    class CLS_SucursalDAL
    {
        #region


        public const string m_BookNamePrefix = "Aud_Sucursales";

        #endregion

        #region Properties

        public string ConnectionString {get; set;}

        #endregion

        
        #region Attributes

        private string TableName = string.Empty;

        #endregion

        #region Constructors

        public CLS_SucursalDAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        #endregion

        #region Methods


        #region Retrieve entity/entities methods
        /// <summary>
        /// Returns an empty list rather than null when there are no live rows; exceptions are
        /// rethrown to the caller.
        /// </summary>
        public List<CLS_SucursalInfo> GetSucursales()
        {
            try
            {
                DataTable datSucursales = GetSucursalesTable();
                List<CLS_SucursalInfo> Result = new List<CLS_SucursalInfo>();
                CLS_SucursalInfo Info;

                if (datSucursales != null && datSucursales.Rows.Count > 0)
                {
                    foreach (DataRow drSucursales in datSucursales.Rows)
                    {
                         Info = new CLS_SucursalInfo();
                        
                         // The query returns only rows with num_doc > 0, so num_doc here is never
                         // a database NULL and always converts to a positive Id.
                         Info.Id = drSucursales["num_doc"] == null ? 0 : Convert.ToInt32(drSucursales["num_doc"]);
                         // A database NULL arrives as DBNull.Value, and its ToString() is an empty
                         // string, so a NULL text column still ends up as "" in the entity.
                         Info.Nombre = drSucursales["Nombre"] == null ? "" : drSucursales["Nombre"].ToString();
                         Info.RFC = drSucursales["Rfc"] == null ? "" : drSucursales["Rfc"].ToString();
                         Info.Calle = drSucursales["Calle"] == null ? "" : drSucursales["Calle"].ToString();
                         Info.NoExterior = drSucursales["NoExterior"] == null ? "" : drSucursales["NoExterior"].ToString();
                         Info.NoInterior = drSucursales["NoInterior"] == null ? "" : drSucursales["NoInterior"].ToString();
                         Info.Colonia = drSucursales["Colonia"] == null ? "" : drSucursales["Colonia"].ToString();
                         Info.Referencia = drSucursales["Referencia"] == null ? "" : drSucursales["Referencia"].ToString();
                         Info.Localidad = drSucursales["Localidad"] == null ? "" : drSucursales["Localidad"].ToString();
                         Info.Municipio = drSucursales["Municipio"] == null ? "" : drSucursales["Municipio"].ToString();
                         Info.Estado = drSucursales["Estado"] == null ? "" : drSucursales["Estado"].ToString();
                         Info.Pais = drSucursales["Pais"] == null ? "" : drSucursales["Pais"].ToString();
                         Info.CodigoPostal = drSucursales["CodigoPostal"] == null ? "" : drSucursales["CodigoPostal"].ToString();
                         Info.Telefono = drSucursales["Telefono"] == null ? "" : drSucursales["Telefono"].ToString();
                         Info.LugarExpedicion = drSucursales["LugarExpedicion"] == null ? "" : drSucursales["LugarExpedicion"].ToString();
                        
                         Result.Add(Info);
                    }
                }
                return Result;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public DataTable  GetSucursalesTable()
        {
            try
            { 

                CLS_MAESTRA dbMaestra_DAL = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                string tableName =  dbMaestra_DAL.GetHeaderTableName(m_BookNamePrefix);

                // Unlike the series query, this query has no Active condition, so inactive
                // branches are returned as well.
                string sql = string.Format("select * from {0} where (num_doc>0)", tableName);
                DataTable datSucursales = SqlHelper.ExecuteDatatable(sql, this.ConnectionString);
                return datSucursales;
          }
          catch (Exception ex)
          {
                throw ex;
          }
            
        }
        #endregion

        #endregion
    }
}
