/*
 * Holds certificate bytes (DataCer), encrypted private-key bytes (DataKey) and their password in
 * memory, and moves them to and from temporary files named after the RFC. SaveToDisk writes the
 * bytes, ReadFromDisk reloads them from the same names, and DeleteFromDisk removes them. Every
 * file name is rebuilt from the current RFC, so RFC must be set before these calls and kept
 * unchanged between them. GetPfx combines certificate and key into a password-protected PKCS#12
 * bundle held in a nested PFX object, which has its own save, read and delete cycle. Disposing
 * either object deletes its files and clears its in-memory data.
 */
using LORVAVEX.MINETRA.Satelites.Guardata.Core.Helpers;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_FIEL_Info : IDisposable
    {
        //*****************************************************************************
        // Global
        //*****************************************************************************
        public enum eFileType
        {
            /// <summary>
            /// Each value is cast to int and written into a temp file name, e.g. RFC "abc" gives
            /// "abcx94.tmp" for CER, "abcx95.tmp" for KEY and "abcx96.tmp" for PFX; changing a
            /// value renames the files, so files written under the old value are no longer found.
            /// </summary>
            CER = 94, KEY = 95, PFX = 96
        }


        #region " Propiedades "
        //*****************************************************************************
        // Contenido de la FIEL (en memoria)
        //*****************************************************************************
        public byte[] DataCer { get; set; }
        /// <summary>
        /// GetPfx decrypts these bytes with Password, and the same Password then protects the
        /// generated PKCS#12 bundle.
        /// </summary>
        public byte[] DataKey { get; set; }
        public string Password { get; set; }
        private string m_RFC = null;
        /// <summary>
        /// Both setter and getter trim and upper-case, and null or whitespace becomes empty, e.g. "
        /// abc123 " is stored and read as "ABC123"; the path helpers lower-case it again for file
        /// names.
        /// </summary>
        public string RFC { get { return (!string.IsNullOrWhiteSpace(m_RFC)) ? m_RFC.Trim().ToUpper() : string.Empty; }  set { m_RFC = string.IsNullOrWhiteSpace(value) ? string.Empty : value.Trim().ToUpper();} }


        //*****************************************************************************
        // Archivos de la FIEL
        //*****************************************************************************
        public string CerFilePath { get; private set; }
        /// <summary>
        /// Both paths are set only after a successful SaveToDisk or ReadFromDisk and are reset to
        /// empty by a failed save, DeleteFromDisk and Dispose; DeleteFromDisk rebuilds its own
        /// paths from RFC instead of reading these.
        /// </summary>
        public string KeyFilePath { get; private set; }

        #endregion


        #region " Métodos "
        //Folder temporal donde se guardaran los archivos de las fieles
        protected static string GetTempPath(string ProyectId = "")
        {
            // Joins the system temp path, "NASATMP" and the project id with no separator, falling
            // back to PROCNASA.GLOBAL.CONFIG.ProjectCode when ProyectId is null or whitespace;
            // e.g. temp "C:\Temp\" and id "P1" give "C:\Temp\NASATMPP1". This works because
            // GetTempPath ends with a separator.
            string temporalFolder = string.Format("{0}NASATMP{1}", System.IO.Path.GetTempPath(), string.IsNullOrWhiteSpace(ProyectId) ? PROCNASA.GLOBAL.CONFIG.ProjectCode : ProyectId);
            if (System.IO.Directory.Exists(temporalFolder) == false)
            {
                System.IO.Directory.CreateDirectory(temporalFolder);
            }
            return temporalFolder;
        }

        /// <summary>
        /// A call with no argument binds to this overload rather than to the one with an optional
        /// parameter, so every GetTempPath() call from the path helpers of both classes uses the
        /// configured project code.
        /// </summary>
        protected static string GetTempPath()
        {
            string temporalFolder = string.Format("{0}NASATMP{1}", System.IO.Path.GetTempPath(), PROCNASA.GLOBAL.CONFIG.ProjectCode);
            if (System.IO.Directory.Exists(temporalFolder) == false)
            {
                System.IO.Directory.CreateDirectory(temporalFolder);
            }
            return temporalFolder;
        }

        //Ruta de archivo temporal CER
        private string GetCerFilePath()
        {
            // Lower-cases the normalized RFC and appends the CER number; an empty RFC gives the
            // same name for every instance, so such instances read and write the same files.
            return System.IO.Path.Combine(CLS_FIEL_Info.GetTempPath(), string.Format("{0}x{1}.tmp", this.RFC.Trim().ToLower(), (int)CLS_FIEL_Info.eFileType.CER));
        }

        //Ruta de archivo temporal KEY
        private string GetKeyFilePath()
        {
            // Same pattern with the KEY number, so both files share one folder and differ only in
            // that number.
            return System.IO.Path.Combine(CLS_FIEL_Info.GetTempPath(), string.Format("{0}x{1}.tmp", this.RFC.Trim().ToLower(), (int)CLS_FIEL_Info.eFileType.KEY));
        }

        //Para guardar las fieles en el folder temporal
        public void SaveToDisk()
        {
            // Paths start empty so the catch block can tell which files were begun and delete only
            // those.
            string CerPath = string.Empty;
            string KeyPath = string.Empty;
            try
            {
                //Guardar archivo CER
                {
                    CerPath = GetCerFilePath();
                    using (var OutputCER = new System.IO.FileStream(CerPath, System.IO.FileMode.Create, System.IO.FileAccess.Write))
                    {
                        // A null DataCer here, or a null DataKey below, throws and ends in the
                        // catch, which removes any file already created.
                        OutputCER.Write(this.DataCer, 0, this.DataCer.Length);
                        OutputCER.Flush(); OutputCER.Close();
                    }
                    //Hacerlo temporal
                    System.IO.FileInfo FileTMP1 = new System.IO.FileInfo(CerPath);
                    // Assigning Attributes replaces every existing attribute with Temporary alone.
                    FileTMP1.Attributes = System.IO.FileAttributes.Temporary;
                }

                //Guardar archivo KEY
                {
                    KeyPath = GetKeyFilePath();
                    using (var OutputKEY = new System.IO.FileStream(KeyPath, System.IO.FileMode.Create, System.IO.FileAccess.Write))
                    {
                        OutputKEY.Write(this.DataKey, 0, this.DataKey.Length);
                        OutputKEY.Flush(); OutputKEY.Close();
                    }
                    //Hacerlo temporal
                    System.IO.FileInfo FileTMP2 = new System.IO.FileInfo(KeyPath);
                    FileTMP2.Attributes = System.IO.FileAttributes.Temporary;
                }

                // Paths are stored only after both files are written, so a partial save never
                // leaves them pointing at a deleted file.
                this.CerFilePath = CerPath;
                this.KeyFilePath = KeyPath;
            }
            catch (Exception Ex)
            {
                //Borrar archivo(s) con problemas
                try { if (!string.IsNullOrWhiteSpace(CerPath)) { System.IO.File.Delete(CerPath); } } catch { }
                // If the KEY write fails, the CER file written just before is deleted too, so a
                // failed save leaves neither file; delete errors are ignored so the first error is
                // the one reported.
                try { if (!string.IsNullOrWhiteSpace(KeyPath)) { System.IO.File.Delete(KeyPath); } } catch { }
                //Resetear rutas si ha ocurrido un error
                this.CerFilePath = string.Empty;
                // After the paths are cleared, the error is rethrown as a plain Exception carrying
                // only the prefixed message, so callers cannot catch it by the first exception's
                // type.
                this.KeyFilePath = string.Empty;
                //
                throw new Exception("SaveToDisk: " + Ex.Message);
            }
        }

        //Para cargar las fieles del folder temporal
        public bool ReadFromDisk()
        {
            // Reports failure by returning false instead of throwing, e.g. when no file was saved
            // for the current RFC.
            try
            {
                //Leer archivo CER
                string CerPath = GetCerFilePath();
                using (var InputCER = new System.IO.FileStream(CerPath, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                {
                    int CerSize = (int)InputCER.Length;
                    byte[] OutputCER = new byte[CerSize];
                    CerSize = InputCER.Read(OutputCER, 0, CerSize);
                    InputCER.Close();
                    // DataCer is replaced before the KEY file is opened, so a missing KEY file
                    // still ends in the catch, which clears both arrays.
                    this.DataCer = OutputCER;
                }

                //Leer archivo KEY
                string KeyPath = GetKeyFilePath();
                using (var InputKEY = new System.IO.FileStream(KeyPath, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                {
                    int KeySize = (int)InputKEY.Length;
                    byte[] OutputKEY = new byte[KeySize];
                    KeySize = InputKEY.Read(OutputKEY, 0, KeySize);
                    InputKEY.Close();
                    this.DataKey = OutputKEY;
                }

                //Guardar rutas de archivos
                this.CerFilePath = CerPath;
                // Paths are recorded only when both reads succeed; on failure the catch leaves any
                // earlier paths unchanged.
                this.KeyFilePath = KeyPath;

                return true;
            }
            catch
            {
                // Both arrays are cleared on any failure, even if the CER part had loaded, so a
                // failed read never leaves only the certificate loaded.
                this.DataCer = null;
                this.DataKey = null;
                return false;
            }
        }

        //Para eliminar las fieles en el folder temporal
        public void DeleteFromDisk()
        {
            //Eliminar archivo CER
            try
            {
                // Deletes the names rebuilt from the current RFC rather than CerFilePath and
                // KeyFilePath, so files saved under an earlier RFC value stay on disk; File.Delete
                // does not throw for a missing file, and each delete has its own try so one
                // failure does not skip the other.
                string CerPath = GetCerFilePath();
                if (!string.IsNullOrWhiteSpace(CerPath)) { System.IO.File.Delete(CerPath); }
            }
            catch { }

            //Eliminar archivo KEY
            try
            {
                string KeyPath = GetKeyFilePath();
                if (!string.IsNullOrWhiteSpace(KeyPath)) { System.IO.File.Delete(KeyPath); }
            }
            catch { }

            //Resetear rutas
            this.CerFilePath = string.Empty;
            this.KeyFilePath = string.Empty;
        }

        //Obtener entidad PFX basada en los datos de esta entidad
        public CLS_FIEL_Info.PFX GetPfx()
        {
            try
            {
                // Returns null rather than throwing when the certificate, the key or the password
                // is missing; the password is required because it both decrypts the key and
                // protects the output.
                if (this.DataCer == null || this.DataCer.Length == 0) { return null; }
                if (this.DataKey == null || this.DataKey.Length == 0) { return null; }
                if (string.IsNullOrWhiteSpace(this.Password)) { return null; }



                byte[] PfxData = null;

                // Loads the certificate with the .NET class, then converts it to a BouncyCastle
                // certificate, because the PKCS#12 store below works with BouncyCastle types.
                var x509_certificate2 = new X509Certificate2(this.DataCer);
                // DecryptKey reads DataKey as an encrypted PKCS#8 key; a wrong password or another
                // key format throws, and GetPfx then returns null through the empty catch.
                var PrivateKey = PrivateKeyFactory.DecryptKey(this.Password.ToCharArray(), new MemoryStream(this.DataKey));
                var x509_certificate_structure = Org.BouncyCastle.Security.DotNetUtilities.FromX509Certificate(x509_certificate2).CertificateStructure;
                Org.BouncyCastle.X509.X509Certificate pfx_x509_certificate = new Org.BouncyCastle.X509.X509Certificate(x509_certificate_structure);

                //pkcs12 contains private key and certificate information
                X509CertificateEntry[] pkcs12_entries = new X509CertificateEntry[1];
                // The chain holds only the certificate from DataCer, with no issuer certificates.
                pkcs12_entries[0] = new X509CertificateEntry(pfx_x509_certificate);

                Pkcs12Store pkcs12_store = new Pkcs12Store();
                // The key entry binds the decrypted private key to that one-certificate chain.
                pkcs12_store.SetKeyEntry("", new AsymmetricKeyEntry(PrivateKey), pkcs12_entries);

                using (MemoryStream pfx_stream = new MemoryStream())
                {
                    // The store is saved with the same Password, with SecureRandom supplying the
                    // random values the encoding needs, so the bundle opens with the same password
                    // as the key.
                    pkcs12_store.Save(pfx_stream, this.Password.ToCharArray(), new SecureRandom());
                    PfxData = pfx_stream.ToArray();
                }

                // ConvertToDefiniteLength re-encodes the saved bytes with definite lengths, using
                // the password; the new object copies Password and RFC, so its file name matches
                // this RFC with the PFX number.
                return new CLS_FIEL_Info.PFX() { DataPfx = Pkcs12Utilities.ConvertToDefiniteLength(PfxData, this.Password.ToCharArray()), Password = this.Password, RFC = this.RFC };
            }
            catch { }
            // Any failure while building the bundle is swallowed, so null covers both missing
            // input and a failed conversion.
            return null;
        }
        #endregion


        /// <summary>
        /// Holds a PKCS#12 bundle and its password; it uses the outer folder helpers and names its
        /// file from RFC with the PFX number.
        /// </summary>
        public class PFX : IDisposable
        {
            //*****************************************************************************
            // Global
            //*****************************************************************************
            //Para obtener ruta de archivo temporal
            private string GetPfxFilePath()
            {
                // GetPfxFilePath() calls bind here, so ReadFromDisk, DeleteFromDisk and the
                // parameterless SaveToDisk use the configured project folder.
                return System.IO.Path.Combine(CLS_FIEL_Info.GetTempPath(), string.Format("{0}x{1}.tmp", this.RFC.Trim().ToLower(), (int)CLS_FIEL_Info.eFileType.PFX));
            }
            private string GetPfxFilePath(string ProyectId = "")
            {
                // An empty or whitespace ProyectId falls back inside GetTempPath to the configured
                // project code, so SaveToDisk("") writes to the same path as SaveToDisk().
                return System.IO.Path.Combine(CLS_FIEL_Info.GetTempPath(ProyectId), string.Format("{0}x{1}.tmp", this.RFC.Trim().ToLower(), (int)CLS_FIEL_Info.eFileType.PFX));
            }


            #region " Propiedades "
            //*****************************************************************************
            // Contenido de la FIEL (en memoria)
            //*****************************************************************************
            public byte[] DataPfx { get; set; }
            public string Password { get; set; }
            private string m_RFC = null;
            /// <summary>
            /// Normalized like the outer RFC; GetPfx sets it, and changing it afterwards changes
            /// the PFX file path.
            /// </summary>
            public string RFC { get { return (!string.IsNullOrWhiteSpace(m_RFC)) ? m_RFC.Trim().ToUpper() : string.Empty; } set { m_RFC = string.IsNullOrWhiteSpace(value) ? string.Empty : value.Trim().ToUpper(); } }


            //*****************************************************************************
            // Archivos de la FIEL
            //*****************************************************************************
            public string PfxFilePath { get; private set; }
            #endregion

            #region " Métodos "
            //Para guardar las fieles en el folder temporal
            public void SaveToDisk(string ProyectId = "")
            {
                // Empty until a path is built, so the catch deletes only a file that was begun.
                string PfxPath = string.Empty;
                try
                {
                    //Guardar archivo PFX
                    {
                        // With a ProyectId the file goes under that project's folder, but
                        // ReadFromDisk always uses the default folder, so that file is not found
                        // by it; DeleteFromDisk also removes the path saved in PfxFilePath.
                        PfxPath = GetPfxFilePath(ProyectId);
                        using (var OutputPFX = new System.IO.FileStream(PfxPath, System.IO.FileMode.Create, System.IO.FileAccess.Write))
                        {
                            // A null DataPfx throws here; the catch removes the file and rethrows
                            // a plain Exception with a prefixed message.
                            OutputPFX.Write(this.DataPfx, 0, this.DataPfx.Length);
                            OutputPFX.Flush(); OutputPFX.Close();
                        }
                        //Hacerlo temporal
                        System.IO.FileInfo FileTMP1 = new System.IO.FileInfo(PfxPath);
                        FileTMP1.Attributes = System.IO.FileAttributes.Temporary;
                    }

                    // PfxFilePath records where this overload wrote, and DeleteFromDisk reads it
                    // in addition to the default path.
                    this.PfxFilePath = PfxPath;
                }
                catch (Exception Ex)
                {
                    //Borrar archivo(s) con problemas
                    try { if (!string.IsNullOrWhiteSpace(PfxPath)) { System.IO.File.Delete(PfxPath); } } catch { }
                    //Resetear rutas si ha ocurrido un error
                    this.PfxFilePath = string.Empty;
                    //
                    throw new Exception("SaveToDisk: " + Ex.Message);
                }
            }

            //Para guardar las fieles en el folder temporal
            public void SaveToDisk()
            {
                string PfxPath = string.Empty;
                try
                {
                    //Guardar archivo PFX
                    {
                        // Same steps as the overload above, with the path taken from the
                        // configured project folder.
                        PfxPath = GetPfxFilePath();
                        using (var OutputPFX = new System.IO.FileStream(PfxPath, System.IO.FileMode.Create, System.IO.FileAccess.Write))
                        {
                            OutputPFX.Write(this.DataPfx, 0, this.DataPfx.Length);
                            OutputPFX.Flush(); OutputPFX.Close();
                        }
                        //Hacerlo temporal
                        System.IO.FileInfo FileTMP1 = new System.IO.FileInfo(PfxPath);
                        FileTMP1.Attributes = System.IO.FileAttributes.Temporary;
                    }

                    this.PfxFilePath = PfxPath;
                }
                catch (Exception Ex)
                {
                    //Borrar archivo(s) con problemas
                    try { if (!string.IsNullOrWhiteSpace(PfxPath)) { System.IO.File.Delete(PfxPath); } } catch { }
                    //Resetear rutas si ha ocurrido un error
                    this.PfxFilePath = string.Empty;
                    //
                    throw new Exception("SaveToDisk: " + Ex.Message);
                }
            }

            //Para cargar las fieles del folder temporal
            public bool ReadFromDisk()
            {
                // Reads from the default folder path only, returning false and clearing DataPfx on
                // any failure while leaving PfxFilePath as it was.
                try
                {
                    //Leer archivo PFX
                    string path = GetPfxFilePath();
                    using (var InputPFX = new System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                    {
                        int Size = (int)InputPFX.Length;
                        byte[] Output = new byte[Size];
                        Size = InputPFX.Read(Output, 0, Size);
                        InputPFX.Close();
                        this.DataPfx = Output;
                    }

                    //Guardar rutas de archivos
                    this.PfxFilePath = path;

                    return true;
                }
                catch
                {
                    this.DataPfx = null;
                    return false;
                }
            }

            //Para eliminar las fieles en el folder temporal
            public void DeleteFromDisk()
            {
                //Eliminar archivo PFX
                try
                {
                    // First deletes the default-folder name derived from RFC.
                    string path = GetPfxFilePath();
                    if (!string.IsNullOrWhiteSpace(path)) { System.IO.File.Delete(path); }
                }
                catch { }
                // Then deletes the recorded path, which differs only after a save to another
                // project folder; deleting the same name twice does no harm because File.Delete
                // ignores missing files.
                try { if (!string.IsNullOrWhiteSpace(this.PfxFilePath)) { System.IO.File.Delete(this.PfxFilePath); } } catch { }

                //Resetear rutas
                this.PfxFilePath = string.Empty;
            }
            #endregion


            #region "IDisposable"

            // Para detectar llamadas redundantes
            private bool disposedValue;

            /// <summary>
            /// DeleteFromDisk runs before RFC is cleared because the file path is rebuilt from RFC;
            /// clearing it first would target the empty-RFC name instead. disposedValue makes
            /// repeated calls do nothing.
            /// </summary>
            protected virtual void Dispose(bool disposing)
            {
                if (!disposedValue)
                {
                    DeleteFromDisk();

                    this.DataPfx = null;
                    
                    this.PfxFilePath = string.Empty;
                    this.RFC = string.Empty;
                    this.Password = string.Empty;

                    disposedValue = true;
                }
            }

            public void Dispose()
            {
                Dispose(true);
                GC.SuppressFinalize(this);
            }
            #endregion

        }

        #region "IDisposable"

        // Para detectar llamadas redundantes
        private bool disposedValue;

        /// <summary>
        /// Same order as in PFX: the files are deleted while RFC still names them, then the bytes,
        /// paths, RFC and password are cleared, and later calls do nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                // This removes the CER and KEY files for this RFC even if another instance with
                // the same RFC wrote them.
                DeleteFromDisk();

                this.DataCer = null;
                this.DataKey = null;

                this.CerFilePath = string.Empty;
                this.KeyFilePath = string.Empty;
                this.RFC = string.Empty;
                this.Password = string.Empty;
                
                disposedValue = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            // Disposing this object does not dispose a PFX returned by GetPfx; that object removes
            // its own file when it is disposed.
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
