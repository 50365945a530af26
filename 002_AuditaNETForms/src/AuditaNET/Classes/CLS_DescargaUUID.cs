/*
 * Reads up to 2000 TEMPUUID rows whose procesado is null, joining their UUIDs into one
 * comma-separated string and their IDs into a quoted list. It then shows a login form, up to three
 * times, until the browser that form exposes sits on the expected portal page with the search
 * panel. Next it passes the UUIDs to a second form, shows that form, and finally marks the fetched
 * rows 'ok'. Any failure is rethrown as a new Exception carrying only the message.
 */
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace AuditaNET.Classes
{
  public class CLS_DescargaUUID
  {
    /// <summary>
    /// Chooses which property of the second form gets the UUID list: true sets UUIDRecibidos, false
    /// sets UUIDEmitidos.
    /// </summary>
    public bool Recibido { get; set; }

    public void proceso()
    {
      try
      {
        string strSql = " SELECT TOP 2000 ID, UUID,PROCESADO FROM TEMPUUID WHERE procesado IS NULL";
        DataTable dataTable = SqlHelper.ExecuteDatatable(strSql, CONFIG.SystemConnectionString);
        if (dataTable.Rows.Count <= 0)
        {
          MessageBox.Show("No se encontraro UUIDs");
        }
        else
        {
          string uuids = null;
          string ids = null;
          foreach (DataRow row in dataTable.Rows)
          {
            // The first non-empty UUID starts the list, so an empty UUID at the start adds no
            // leading comma to uuids.
            if (string.IsNullOrEmpty(uuids))
            {
              uuids = row["UUID"].ToString();
            }
            else
            {
              uuids += string.Format(",{0}", row["UUID"].ToString());
            }
            // Every row's ID is kept, even one with an empty UUID. IDs are quoted with doubled
            // single quotes because they are pasted straight into the IN clause of the update.
            ids = (ids == null ? "" : ids + ",") + string.Format("'{0}'", row["ID"].ToString().Replace("'", "''"));
          }
          // If every fetched UUID was empty, no form is shown and no row is marked, so those rows
          // still match the select's filter.
          if (!string.IsNullOrEmpty(uuids))
          {
            AuditaNET.Forms.SATProcess.xANC590010 satProcessXanc590010 = new AuditaNET.Forms.SATProcess.xANC590010();
            int attempt = 0;
            bool retry = true;
            while (retry)
            {
              ++attempt;
              bool loggedIn = true;
              AuditaNET.Forms.SATProcess.xANC100013 satProcessXanc100013 = new AuditaNET.Forms.SATProcess.xANC100013();
              satProcessXanc100013.Size = new Size(5, 5);
              satProcessXanc100013.AttemptLogin = attempt;
              satProcessXanc100013.ShowDialog();
              // Login fails on an error message, a null browser, a different URL or a page lacking
              // the search panel element. A third failed attempt throws; otherwise the loop
              // repeats with a new login form.
              if (!string.IsNullOrEmpty(satProcessXanc100013.ErrorMessage))
                loggedIn = false;
              else if (satProcessXanc100013.WebBrowserSAT == null)
                loggedIn = false;
              else if (satProcessXanc100013.WebBrowserSAT != null && satProcessXanc100013.WebBrowserSAT.Url.ToString() != "https://portalcfdi.facturaelectronica.sat.gob.mx/")
                loggedIn = false;
              else if (satProcessXanc100013.WebBrowserSAT != null && satProcessXanc100013.WebBrowserSAT.Document != null && satProcessXanc100013.WebBrowserSAT.Document.GetElementById("ctl00_MainContent_UpnlBusqueda") == null)
                loggedIn = false;
              satProcessXanc100013.Dispose();
              if (!loggedIn && attempt == 3)
                throw new Exception("No se pudo iniciar sesión en SAT");
              if (loggedIn)
                retry = false;
            }
            if (this.Recibido)
              satProcessXanc590010.UUIDRecibidos = uuids;
            else
              satProcessXanc590010.UUIDEmitidos = uuids;
            satProcessXanc590010.IsAuto = true;
            satProcessXanc590010.ShowDialog();
            satProcessXanc590010.Dispose();
            // Rows are marked only after the second form closes, so an exception before this point
            // leaves procesado null.
            string strSql2 = "update TEMPUUID set procesado = 'ok' where id in (" + ids + ") ";
            SqlHelper.ExecuteNonQuery(strSql2, CONFIG.SystemConnectionString);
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
