using System;
using System.Data.SqlClient;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites;
using LORVAVEX.MINETRA.Satelites.Guardata.Core;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
  /// <summary>
  /// Capa de Acceso a Datos para el catalogo de los grupos de cuentas contables SAT
  /// </summary>
  public class CLS_gMaestraSAT_DAL : LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_gMaestraDAL
  {
    #region Propiedades
    public override string BookName
    {
      get { return "gMaestraSAT"; }
    }

    CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();
    private string HeaderTableName = string.Empty;
    #endregion

		#region Campos
		CLS_gMaestraSATFieldNames fieldname = new CLS_gMaestraSATFieldNames();
		#endregion

    #region Métodos

    /// <summary>
    /// Gets next id to use in a TABLE
    /// </summary>
    public int GetNextId(string BookName, ref SqlConnection connection, ref SqlTransaction transacConnection)
    {
      // Runs on the caller's connection and transaction, so the read sees that transaction's
      // uncommitted inserts.
      try
      {
        // Get current ident of the TABLE
        Object obj = SqlHelper.ExecuteScalar(string.Format(@"SELECT CASE WHEN (SELECT last_value FROM sys.identity_columns WHERE object_id = OBJECT_ID('{0}')) IS NULL THEN IDENT_SEED ('{0}') - 1 ELSE IDENT_CURRENT ('{0}') END AS Current_Identity;", (BookName ?? string.Empty).Replace("'", "''")), connection, transacConnection);
        // IDENT_CURRENT gives NULL when the name is not a table the caller can see, so that case
        // yields 1, as does an empty name. Otherwise the result is the last identity plus one,
        // e.g. 41 gives 42, or the seed when the table has no identity value in use yet.
        Int32 CurrentIdentity = (obj == null || obj == DBNull.Value) ? 1 : Convert.ToInt32(obj) + 1;
        return CurrentIdentity;
      }
      catch (Exception ex)
      {
        // Only the message is kept, with the method name in front. The inner exception and stack
        // trace are lost.
        throw new Exception(string.Format("GetNextId: {0}", ex.Message));
      }
    }
    #endregion
  }
}
