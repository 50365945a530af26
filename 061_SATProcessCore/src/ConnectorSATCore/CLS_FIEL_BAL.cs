/*
 * Assembles the stored FIEL credential set from the database. GetFiel reads the temporary FIEL
 * record through CLS_FielTemporal_BAL and copies its RFC and private-key password into a
 * CLS_FIEL_Info. It then pulls the certificate and key bytes, which are stored as file attachments
 * of the "Aud_FielTemporal" book. GetPfx calls GetFiel and asks the resulting object for a PKCS#12
 * bundle. Both methods use the ConnectionString chosen in the constructor, and both report failure
 * by returning null instead of throwing.
 */
using Ionic.Zip;
using System;
using LORVAVEX.EVRERA.BusinessLayer;
using System.Data.SqlClient;
using ConnectorSATCore.EntityObjects;
using System.Diagnostics;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace ConnectorSATCore
{
    public class CLS_FIEL_BAL
    {
        #region - Constructors -

        /// <summary>
        /// An empty or whitespace argument falls back to the global system connection string, so a
        /// caller without its own connection uses the shared one.
        /// </summary>
        public CLS_FIEL_BAL(string ConnectionString = "")
        {
            //Se valida de dónde se está llamando, si de Audita o LORVAVEXService
            if (!string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = ConnectionString;
            else
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
        }

        #endregion - Constructors -

        #region - Properties -

        public string ConnectionString { get; set; }

        #endregion - Properties -

        #region - Methods -

        public CLS_FIEL_Info GetFiel()
        {
            try
            {
                CLS_FielTemporalInfo fielTemporal = null;
                fielTemporal = new CLS_FielTemporal_BAL(this.ConnectionString).GetFIELInfo();

                // Thrown only to reach the catch below, so a missing record ends as a null result
                // plus a trace line.
                if (fielTemporal == null)
                    throw new Exception("No fué posible obtener la FIEL.");
                CLS_FIEL_Info fiel = new CLS_FIEL_Info()
                {
                    Password = fielTemporal.ClavePrivada,
                    RFC = fielTemporal.RFC
                };

                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book bo_book = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book();
                bo_book.ConnectionString = this.ConnectionString;
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo bookInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo();
                // The book record supplies the Id under which the certificate and key attachments
                // are filed, so it must be fetched before either GetFileData call.
                bookInfo = bo_book.GetBook("Aud_FielTemporal");

                var boFileField = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL();
                boFileField.ConnectionString = this.ConnectionString;
                // The attachment fields share their names with the record's RutaCertificado and
                // RutaKey columns and are located by the FIEL record's Id.
                fiel.DataCer = boFileField.GetFileData(bookInfo.Id, "E", fielTemporal.Id, "RutaCertificado");
                fiel.DataKey = boFileField.GetFileData(bookInfo.Id, "E", fielTemporal.Id, "RutaKey");

                return fiel;
            }
            catch (Exception ex)
            {
                // Errors go only to Trace, so callers see just null and cannot tell which step
                // failed.
                Trace.WriteLine("GetFiel: " + ex.Message);
                return null;
            }
        }


        public CLS_FIEL_Info.PFX GetPfx()
        {
            try
            {
                CLS_FIEL_Info fiel = this.GetFiel();
                // Returns null in three cases: GetFiel returned null, CLS_FIEL_Info.GetPfx
                // returned null because a part is missing or could not be decrypted, or something
                // threw.
                return fiel != null ? fiel.GetPfx() : null;
            }
            catch
            {
                return null;
            }

        }

        #endregion - Methods -
    }
}
