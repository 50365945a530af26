/*
 * Holds a FIEL credential set (certificate bytes, encrypted private-key bytes, password and RFC)
 * and moves it between memory, temporary files and a PKCS#12 bundle. SaveToDisk, ReadFromDisk and
 * DeleteFromDisk build fixed file names from the RFC and the eFileType numbers, inside a
 * per-project folder under the system temp path. Any instance with the same RFC and project code
 * therefore reaches the same files. GetPfx decrypts the key with the password and packs it with
 * the certificate into the nested PFX type, which writes its own time-stamped file under a shared
 * lock. Dispose on either type deletes the files and clears the data.
 */
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using System;
using System.IO;
using System.Linq;

namespace ConnectorSATCore.EntityObjects
{
    public class CLS_FIEL_Info : IDisposable
    {
        #region - Enums -

        /// <summary>
        /// Each value becomes part of a temporary file name: 94 for the certificate, 95 for the key
        /// and 96 for the PFX bundle.
        /// </summary>
        public enum eFileType : int
        {
            CER = 94,
            KEY = 95,
            PFX = 96
        }

        #endregion - Enums -

        #region - Attributes -

        private string m_RFC;
        /// <summary>
        /// Set by the first Dispose call so that later calls do nothing.
        /// </summary>
        private bool disposedValue = false; // To detect redundant calls

        #endregion - Attributes -

        #region - Properties -

        public byte[] DataCer { get; set; }
        public byte[] DataKey { get; set; }
        public string Password { get; set; }

        /// <summary>
        /// Stored and returned trimmed and upper-cased, with null or whitespace turned into an
        /// empty string; for example ' abc123 ' is kept as 'ABC123'.
        /// </summary>
        public string RFC
        {
            get { return string.IsNullOrWhiteSpace(m_RFC) ? string.Empty : m_RFC.Trim().ToUpper(); }
            set { m_RFC = string.IsNullOrWhiteSpace(value) ? string.Empty : value.Trim().ToUpper(); }
        }

        /// <summary>
        /// Set by SaveToDisk or ReadFromDisk on success, and cleared by a failed save, by
        /// DeleteFromDisk and by Dispose.
        /// </summary>
        public string CerFilePath { get; private set; }

        public string KeyFilePath { get; private set; }

        #endregion - Properties -

        #region - Methods -

        /// <summary>
        /// Builds the temp path followed by 'NASATMP' and the project id, or the configured project
        /// code when the id is blank, and creates the folder if it is missing. The plain
        /// concatenation relies on Path.GetTempPath ending with a directory separator.
        /// </summary>
        protected static string GetTempPath(string ProyectId = "")
        {
            string folderTemp = string.Format("{0}NASATMP{1}", Path.GetTempPath(), string.IsNullOrWhiteSpace(ProyectId) ? LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode : ProyectId);
            if (!Directory.Exists(folderTemp))
                Directory.CreateDirectory(folderTemp);
            return folderTemp;
        }

        /// <summary>
        /// The RFC is lower-cased here, so RFC 'ABC123' gives 'abc123x94.tmp' inside the project
        /// temp folder.
        /// </summary>
        private string GetCerFilePath()
        {
            return Path.Combine(
                GetTempPath(),
                string.Format("{0}x{1}.tmp", this.RFC.Trim().ToLower(), (int)eFileType.CER));
        }

        private string GetKeyFilePath()
        {
            return Path.Combine(
                GetTempPath(),
                string.Format("{0}x{1}.tmp", this.RFC.Trim().ToLower(), (int)eFileType.KEY));
        }

        /// <summary>
        /// Writes DataCer and then DataKey, overwriting any earlier files for the same RFC, and
        /// marks each file Temporary. The path properties are set only after both writes succeed.
        /// On any error, including a null DataCer or DataKey, the written files are deleted, the
        /// paths are cleared and a new Exception carrying only the original message is thrown.
        /// </summary>
        public void SaveToDisk()
        {
            string cerFilePath = string.Empty;
            string keyFilePath = string.Empty;
            try
            {
                #region - Save File Cer -
                cerFilePath = GetCerFilePath();
                using (FileStream stream = new FileStream(cerFilePath, FileMode.Create, FileAccess.Write))
                {
                    stream.Write(this.DataCer, 0, this.DataCer.Length); // writing data to file
                    stream.Flush(); //that will ensure that all the buffered data is written to file.
                    stream.Close();
                }
                FileInfo cerFileInfo = new FileInfo(cerFilePath);
                // Assigning the property replaces all existing attributes with Temporary alone.
                cerFileInfo.Attributes = FileAttributes.Temporary;
                #endregion - Save File Cer -

                #region - Save File Key -
                keyFilePath = GetKeyFilePath();
                using (FileStream stream = new FileStream(keyFilePath, FileMode.Create, FileAccess.Write))
                {
                    stream.Write(this.DataKey, 0, this.DataKey.Length);
                    stream.Flush();
                    stream.Close();
                }
                FileInfo keyFileInfo = new FileInfo(keyFilePath);
                keyFileInfo.Attributes = FileAttributes.Temporary;
                #endregion - Save File Key -

                this.CerFilePath = cerFilePath;
                this.KeyFilePath = keyFilePath;
            }
            catch (Exception ex)
            {
                // Each path is deleted only if it was computed before the failure. Each delete
                // swallows its own error so that the wrapped exception below is still thrown.
                try
                { if (!string.IsNullOrWhiteSpace(cerFilePath)) File.Delete(cerFilePath); }
                catch { }
                try
                { if (!string.IsNullOrWhiteSpace(keyFilePath)) File.Delete(keyFilePath); }
                catch { }
                this.CerFilePath = string.Empty;
                this.KeyFilePath = string.Empty;
                throw new Exception("SaveToDisk: " + ex.Message);
            }
        }

        /// <summary>
        /// Reads both files at paths derived from the current RFC, so RFC must equal the value used
        /// when saving. If either file is missing or unreadable, both byte arrays are set to null
        /// and false is returned. The path properties change only when both reads succeed.
        /// </summary>
        public bool ReadFromDisk()
        {
            try
            {
                string cerFilePath = GetCerFilePath();
                using (var stream = new FileStream(cerFilePath, FileMode.Open, FileAccess.Read))
                {
                    // The cast to int limits each file to int.MaxValue bytes.
                    int length = (int)stream.Length;
                    byte[] data = new byte[length];
                    length = stream.Read(data, 0, length);
                    stream.Close();
                    this.DataCer = data;
                }

                string keyFilePath = GetKeyFilePath();
                using (FileStream stream = new FileStream(keyFilePath, FileMode.Open, FileAccess.Read))
                {
                    int length = (int)stream.Length;
                    byte[] data = new byte[length];
                    length = stream.Read(data, 0, length);
                    stream.Close();
                    this.DataKey = data;
                }
                this.CerFilePath = cerFilePath;
                this.KeyFilePath = keyFilePath;
                return true;
            }
            catch
            {
                this.DataCer = null;
                this.DataKey = null;
                return false;
            }
        }

        /// <summary>
        /// Deletes both derived files whether or not this instance wrote them, ignores any error
        /// and always clears the path properties; File.Delete does not treat a missing file as an
        /// error.
        /// </summary>
        public void DeleteFromDisk()
        {
            try
            {
                string cerFilePath = GetCerFilePath();
                if (!string.IsNullOrWhiteSpace(cerFilePath))
                    File.Delete(cerFilePath);
            }
            catch { }
            try
            {
                string keyFilePath = GetKeyFilePath();
                if (!string.IsNullOrWhiteSpace(keyFilePath))
                    File.Delete(keyFilePath);
            }
            catch { }
            this.CerFilePath = string.Empty;
            this.KeyFilePath = string.Empty;
        }

        /// <summary>
        /// Returns null when either byte array is null or empty or the password is blank, and also
        /// when a later step throws, such as on a wrong password or an unreadable certificate. On
        /// success the bundle is protected with the same password, and the PFX takes this object's
        /// password and RFC.
        /// </summary>
        public PFX GetPfx()
        {
            try
            {
                if (this.DataCer == null || this.DataCer.Length == 0 || this.DataKey == null || this.DataKey.Length == 0 || string.IsNullOrWhiteSpace(this.Password))
                    return null;

                byte[] byteFile = null;
                using (MemoryStream rawStream = new MemoryStream(this.DataKey))
                {
                    // converting key pair to BouncyCastle format
                    var certificate = new System.Security.Cryptography.X509Certificates.X509Certificate2(this.DataCer);
                    // The key bytes must be an encrypted PKCS#8 private key that the password
                    // opens. The certificate is converted from its .NET form into a BouncyCastle
                    // certificate so the store can hold it.
                    var rawKeyPair = PrivateKeyFactory.DecryptKey(this.Password.ToCharArray(), rawStream);
                    Org.BouncyCastle.X509.X509Certificate bcCert = new Org.BouncyCastle.X509.X509Certificate(Org.BouncyCastle.Security.DotNetUtilities.FromX509Certificate(certificate).CertificateStructure);
                    // creating new PKCS#12 store
                    var pkcs12 = new Pkcs12Store();

                    // A single entry under an empty alias holds the private key together with a
                    // one-certificate chain.
                    pkcs12.SetKeyEntry("", new AsymmetricKeyEntry(rawKeyPair), new[] { new X509CertificateEntry(bcCert) });

                    using (var stream = new MemoryStream())
                    {
                        // opening memory stream and writing newly created store to it
                        pkcs12.Save(stream, this.Password.ToCharArray(), new SecureRandom());
                        byteFile = stream.ToArray();
                    }

                }

                PFX pfx = new PFX();
                // The saved store is re-encoded in definite-length form, with its integrity data
                // recomputed under the same password, before it is handed out.
                pfx.DataPfx = Pkcs12Utilities.ConvertToDefiniteLength(byteFile, this.Password.ToCharArray());
                pfx.Password = this.Password;
                pfx.RFC = this.RFC;
                return pfx;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Runs once. DeleteFromDisk must come before RFC is cleared, because the file names are
        /// built from the RFC. After that, the data, paths, RFC and password are cleared. The
        /// disposing flag is not consulted and no finalizer is declared.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                this.DeleteFromDisk();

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
            GC.SuppressFinalize(this);
        }

        #endregion - Methods -

        /// <summary>
        /// Holds a PKCS#12 bundle with its password and RFC and stores it as a time-stamped
        /// temporary file. Each instance remembers the path it wrote in PfxFilePath.
        /// </summary>
        public class PFX : IDisposable
        {
            #region - Attributes -

            /// <summary>
            /// Static, so the save, read and delete operations of every PFX instance in the process
            /// run one at a time.
            /// </summary>
            private static readonly object LockObject = new object();

            #endregion - Attributes -

            #region - Properties -

            public byte[] DataPfx { get; set; }
            public string Password { get; set; }

            private string m_RFC;
            public string RFC
            {
                get { return string.IsNullOrWhiteSpace(m_RFC) ? string.Empty : m_RFC.Trim().ToUpper(); }
                set { m_RFC = string.IsNullOrWhiteSpace(value) ? string.Empty : value.Trim().ToUpper(); }
            }

            public string PfxFilePath { get; private set; }

            #endregion - Properties -

            #region - Methods -

            private bool disposedValue = false; // To detect redundant calls
            /// <summary>
            /// Upper-cases the RFC, then joins the RFC, 'x96' and the local time formatted as
            /// yyyyMMddHHmmssfff. Saves made in different milliseconds therefore get different
            /// files, and each call yields a new name.
            /// </summary>
            private string GetPfxFilePath(string ProyectId = "")
            {
                this.RFC = this.RFC.Trim().ToUpper();
                string newFileName = string.Format("{0}x{1}_{2:yyyyMMddHHmmssfff}.tmp", this.RFC, (int)eFileType.PFX, DateTime.Now);
                return Path.Combine(GetTempPath(ProyectId), newFileName);
            }

            /// <summary>
            /// Writes DataPfx to a new time-stamped file in the folder for ProyectId, or the
            /// configured project code when it is blank, and records the path in PfxFilePath. On
            /// error the partial file is removed, the path cleared and the message rethrown wrapped
            /// in a new Exception.
            /// </summary>
            public void SaveToDisk(string ProyectId = "")
            {
                string newFilePath = string.Empty;
                try
                {
                    lock (LockObject)
                    {
                        #region - Save File Key -
                        newFilePath = GetPfxFilePath(ProyectId);
                        using (FileStream stream = new FileStream(newFilePath, FileMode.Create, FileAccess.Write))
                        {
                            stream.Write(this.DataPfx, 0, this.DataPfx.Length);
                            stream.Flush();
                            stream.Close();
                        }
                        FileInfo keyFileInfo = new FileInfo(newFilePath);
                        keyFileInfo.Attributes = FileAttributes.Temporary;
                        #endregion - Save File Key -

                        this.PfxFilePath = newFilePath;
                    }
                }
                catch (Exception ex)
                {
                    try
                    { if (!string.IsNullOrWhiteSpace(newFilePath)) File.Delete(newFilePath); }
                    catch { }
                    this.PfxFilePath = string.Empty;
                    throw new Exception("SaveToDisk: " + ex.Message);
                }
            }

            public bool ReadFromDisk()
            {
                try
                {
                    lock (LockObject)
                    {
                        // Reading relies on the PfxFilePath left by a prior SaveToDisk or read.
                        // Without one, a newly generated time-stamped name is tried.
                        string newFilePath = string.IsNullOrWhiteSpace(this.PfxFilePath) ? GetPfxFilePath() : this.PfxFilePath;
                        using (FileStream stream = new FileStream(newFilePath, FileMode.Open, FileAccess.Read))
                        {
                            int length = (int)stream.Length;
                            byte[] data = new byte[length];
                            length = stream.Read(data, 0, length);
                            stream.Close();
                            this.DataPfx = data;
                        }

                        this.PfxFilePath = newFilePath;
                        return true;
                    }
                }
                catch
                {
                    // Any failure leaves DataPfx null and PfxFilePath unchanged.
                    this.DataPfx = null;
                    return false;
                }
            }

            /// <summary>
            /// Deletes the recorded file, or a newly generated name when none is recorded, ignores
            /// errors and always clears PfxFilePath.
            /// </summary>
            public void DeleteFromDisk()
            {
                try
                {
                    lock (LockObject)
                    {
                        string pfxFilePath = string.IsNullOrWhiteSpace(this.PfxFilePath) ? GetPfxFilePath() : this.PfxFilePath;
                        if (!string.IsNullOrWhiteSpace(pfxFilePath))
                            File.Delete(pfxFilePath);
                    }
                }
                catch { }
                this.PfxFilePath = string.Empty;
            }

            /// <summary>
            /// Runs once. Deletes the file while PfxFilePath is still set, then clears the bundle,
            /// path, RFC and password.
            /// </summary>
            protected virtual void Dispose(bool disposing)
            {
                if (!disposedValue)
                {
                    this.DeleteFromDisk();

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

            #endregion - Methods -
        }
    }
}
