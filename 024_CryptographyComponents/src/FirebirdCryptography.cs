/*
 * Turns a password-protected private key and an X.509 certificate into an RSA-wrapped key file,
 * then reads that file back to produce RSA signatures and to report the stored expiry date and
 * noCertificate string. ExtractAndEncryptPrivateKey drives the write path. It runs openssl as
 * child processes on fixed file paths from Constants, parses the text output into RSAParameters
 * held in keyParam, and loads the certificate into clientCert, dateOfExpire and noCertificate. A
 * binary writer then encrypts all of these line by line. The steps pass data through instance
 * fields and files, so they must run in that order on one instance. readKeyFromFile reverses the
 * line layout, and a separate Win32 interop routine builds a public-key provider straight from a
 * certificate.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Security.Cryptography.X509Certificates;
using System.Runtime.InteropServices;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using Cryptography.Entities;
using System.Diagnostics;
using System.ComponentModel;
using Cryptography.Configuration;

namespace Cryptography.Components
{
    public partial class FirebirdCryptography
    {
        /// <summary>
        /// Private key parts parsed from openssl's text output by generateXmlPrivateKey; both
        /// binary writers read it, so it must be filled before either runs.
        /// </summary>
        private RSAParameters keyParam;
        /// <summary>
        /// Expiry written into the key file; set from the caller's value or the certificate's
        /// NotAfter, and reset to DateTime.MinValue at the start of each extraction.
        /// </summary>
        private DateTime dateOfExpire;
        /// <summary>
        /// Starts as a fixed prefix from initializeVariables and gets 20 serial-number characters
        /// appended per extraction; it is ASCII-encoded, encrypted and written as the last line of
        /// the key file.
        /// </summary>
        private string noCertificate;
        /// <summary>
        /// Certificate loaded during extraction; CheckKeyMatch takes its public key and
        /// generateBinaryPrivateKey embeds its raw data, so both need it set first.
        /// </summary>
        private X509Certificate2 clientCert;
        /// <summary>
        /// Supplies the openssl executable path and the fixed file names through which the steps
        /// hand data to each other.
        /// </summary>
        private Constants consts;

        /// <summary>
        /// Filled by convertPFXFile2ByteArray with the whole PFX file content.
        /// </summary>
        private byte[] arrCert;
        /// <summary>
        /// Key size in bits; calculePosition derives byte counts from it (1024 gives 128 for a
        /// whole value and 64 for a half), and only exactly 2048 selects the large wrapping
        /// provider.
        /// </summary>
        private int privateKeyLength = 1024;

        public FirebirdCryptography()
        {
            consts = new Constants();
            this.PrivateKeySize = 1024;
        }

        /// <summary>
        /// No range check: any value is accepted, openPrivateKeyFile overwrites it with the size it
        /// parses, and a value such as 1536 yields 192-byte whole values and 96-byte halves.
        /// </summary>
        public int PrivateKeySize
        {
            set
            {
                privateKeyLength = value;
            }
            get
            {
                return (privateKeyLength);
            }
        }

        /// <summary>
        /// Returns 0 on success, or the number of the first step that reports false: 1 openssl
        /// decryption, 2 key text generation, 3 XML export, 4 certificate/key mismatch, 5 binary
        /// key file write. Exceptions from a step propagate instead of becoming a code. In every
        /// case the finally block removes the temporary files.
        /// </summary>
        public int ExtractAndEncryptPrivateKey(string privateKeyFilePath, string privateKeyPassword, string certificateFilePath, DateTime? dateOfExpiry)
        {
            int status;

            try
            {
                status = 0;
                // Resets noCertificate, keyParam and dateOfExpire so values from an earlier call
                // on the same instance do not flow into this key file.
                this.initializeVariables();

                if (this.decryptPrivateKey(privateKeyFilePath, privateKeyPassword))
                {
                    if (this.generateKey())
                    {
                        // Also sets privateKeyLength from the parsed text, which later steps use
                        // for sizes.
                        if (this.generateXmlPrivateKey(null))
                        {
                            // Fills clientCert, dateOfExpire and noCertificate, which the next two
                            // steps read.
                            this.ExtractPublicKeyFromX509Certificate(certificateFilePath, dateOfExpiry);

                            // The text key file must still exist here, because CheckKeyMatch
                            // parses it again rather than reusing keyParam.
                            if (this.CheckKeyMatch())
                            {
                                // Writes the twelve-line wrapped key file from keyParam,
                                // dateOfExpire and noCertificate.
                                if (this.generateBinaryPrivateKeySmall())
                                {
                                    status = 0;
                                }
                                else
                                {
                                    status = 5;
                                }
                            }
                            else
                            {
                                status = 4;
                            }
                        }
                        else
                        {
                            status = 3;
                        }
                    }
                    else
                    {
                        status = 2;
                    }
                }
                else
                {
                    status = 1;
                }
            }
            catch (System.Exception e)
            {
                throw;
            }
            finally
            {
                // Runs after success, a failure code or an exception, removing the copied input
                // key, the PEM and text files and the certificate temporaries; the XML and wrapped
                // key outputs are not in that list.
                this.deleteTemporaryFile();
            }
            return status;
        }

        /// <summary>
        /// Produces an RSA PKCS#1 signature over the UTF-8 bytes of data2Encrypt with an MD5
        /// digest, using the private key recovered from the wrapped key file, and returns it as
        /// Base64.
        /// </summary>
        public string EncryptData(string data2Encrypt, string privateKeyConfigFilePath)
        {
            try
            {
                PrivateKeyConfigurationEntity privateKeyConfigurationEntity = this.readKeyFromFile(privateKeyConfigFilePath);
                RSACryptoServiceProvider rsaCryptoServiceProvider = new RSACryptoServiceProvider();
                rsaCryptoServiceProvider.ImportParameters(privateKeyConfigurationEntity.RsaParam);
                byte[] dataToEncrypt = Encoding.UTF8.GetBytes(data2Encrypt);
                byte[] signedData = rsaCryptoServiceProvider.SignData(dataToEncrypt, new MD5CryptoServiceProvider());
                // Encodes exactly the first 128 bytes, the full signature length of a 1024-bit
                // key.
                return Convert.ToBase64String(signedData, 0, 128);
            }
            catch (System.Exception e)
            {
                throw;
            }
        }

        /// <summary>
        /// Same flow as EncryptData with a SHA-1 digest; the encoded length follows
        /// privateKeyLength, so 1024 bits gives 128 bytes and 2048 gives 256.
        /// </summary>
        public string EncryptDataSHA1(string data2Encrypt, string privateKeyConfigFilePath)
        {
            try
            {
                PrivateKeyConfigurationEntity privateKeyConfigurationEntity = this.readKeyFromFile(privateKeyConfigFilePath);
                RSACryptoServiceProvider rsaCryptoServiceProvider = new RSACryptoServiceProvider();
                rsaCryptoServiceProvider.ImportParameters(privateKeyConfigurationEntity.RsaParam);
                byte[] dataToEncrypt = Encoding.UTF8.GetBytes(data2Encrypt);
                byte[] signedData = rsaCryptoServiceProvider.SignData(dataToEncrypt, new SHA1CryptoServiceProvider());
                return Convert.ToBase64String(signedData, 0, this.calculePosition(this.privateKeyLength, 1));
            }
            catch (System.Exception e)
            {
                throw;
            }
        }

        /// <summary>
        /// SHA-256 variant; as with SHA-1, the instance's key size decides both the wrapping
        /// provider used to read the file and the signature length encoded.
        /// </summary>
        public string EncryptDataSHA256(string data2Encrypt, string privateKeyConfigFilePath)
        {
            try
            {
                PrivateKeyConfigurationEntity privateKeyConfigurationEntity = this.readKeyFromFile(privateKeyConfigFilePath);
                RSACryptoServiceProvider rsaCryptoServiceProvider = new RSACryptoServiceProvider();
                rsaCryptoServiceProvider.ImportParameters(privateKeyConfigurationEntity.RsaParam);
                byte[] dataToEncrypt = Encoding.UTF8.GetBytes(data2Encrypt);
                byte[] signedData = rsaCryptoServiceProvider.SignData(dataToEncrypt, new SHA256CryptoServiceProvider());
                return Convert.ToBase64String(signedData, 0, this.calculePosition(this.privateKeyLength, 1));
            }
            catch (System.Exception e)
            {
                throw;
            }
        }

        /// <summary>
        /// Decrypts the whole key file just to return its stored expiry; nothing is cached between
        /// calls.
        /// </summary>
        public DateTime GetDateOfExpiry(string privateKeyConfigFilePath)
        {
            PrivateKeyConfigurationEntity privateKeyConfigurationEntity;
            try
            {
                privateKeyConfigurationEntity = this.readKeyFromFile(privateKeyConfigFilePath);
            }
            catch (System.Exception e)
            {
                throw;
            }
            return privateKeyConfigurationEntity.DateOfExpire;
        }

        /// <summary>
        /// Returns the ASCII string from the key file's last line, with surrounding whitespace
        /// trimmed by readKeyFromFile.
        /// </summary>
        public string GetNoCertificate(string privateKeyConfigFilePath)
        {
            PrivateKeyConfigurationEntity privateKeyConfigurationEntity;
            try
            {
                privateKeyConfigurationEntity = this.readKeyFromFile(privateKeyConfigFilePath);
            }
            catch (System.Exception e)
            {
                throw;
            }
            return privateKeyConfigurationEntity.NoCertificate;
        }

        private void initializeVariables()
        {
            // This fixed value is the prefix that ExtractPublicKeyFromX509Certificate later
            // appends to.
            this.noCertificate = "6161quyctB";
            this.keyParam = new RSAParameters();
            this.dateOfExpire = DateTime.MinValue;
        }

        /// <summary>
        /// Copies the given key file to the fixed temporary path, runs openssl on it with the
        /// quoted password and asks for PEM output at the fixed PEM path; true only when openssl
        /// exits with code 0.
        /// </summary>
        private bool decryptPrivateKey(string pvtKeyFile, string pvtKeyPassword)
        {
            bool status = false;

            // Quoting keeps a password containing spaces or quotes as a single argument after
            // pass:.
            pvtKeyPassword = this.quoteArgument(pvtKeyPassword);

            // Overwrites any earlier copy; deleteTemporaryFile removes this copy afterwards.
            File.Copy(pvtKeyFile, this.consts.PRIVATE_KEY_FILE, true);

            string strCmdText = "-in " + this.consts.PRIVATE_KEY_FILE + " -passin pass:" +
                pvtKeyPassword + " -outform PEM -out " + this.consts.PRIVATE_PEM_FILE;

            Process opensslProcess = Process.Start(new ProcessStartInfo(this.consts.OPENSSL_EXE, strCmdText)
            {
                WindowStyle = ProcessWindowStyle.Hidden
            });

            // Spins on HasExited until openssl ends, because ExitCode can only be read after the
            // process has exited.
            do
            {
            } while (!opensslProcess.HasExited);

            if (opensslProcess.ExitCode == 0)
            {
                status = true;
            }

            return status;
        }

        /// <summary>
        /// Wraps a value in double quotes following the Windows command-line rule: backslashes are
        /// literal except before a quote, where they are doubled and one more escapes the quote.
        /// Example: a\"b becomes "a\\\"b", and a trailing c:\dir\ becomes "c:\dir\\" so the closing
        /// quote stays unescaped. Null becomes "".
        /// </summary>
        private string quoteArgument(string value)
        {
            StringBuilder quoted = new StringBuilder("\"");
            int backslashes = 0;
            foreach (char c in value ?? string.Empty)
            {
                // Backslashes are only counted here, because the next character decides whether
                // they must be doubled.
                if (c == '\\')
                {
                    backslashes++;
                    continue;
                }
                // Before a quote, n backslashes become 2n+1 (n=1 gives 3); before any other
                // character they are written as they were.
                quoted.Append('\\', c == '"' ? backslashes * 2 + 1 : backslashes);
                quoted.Append(c);
                backslashes = 0;
            }
            // Doubles trailing backslashes so they cannot escape the closing quote added next.
            quoted.Append('\\', backslashes * 2);
            quoted.Append('"');
            return quoted.ToString();
        }

        /// <summary>
        /// Copies the certificate to the fixed temporary path and has openssl convert it from DER
        /// to PEM; true on exit code 0.
        /// </summary>
        private bool ExtractCertificateOrCSR(string certFile)
        {
            bool status = false;

            File.Copy(certFile, consts.CERTIFICATE_FILE, true);

            string strCmdText = "-in " + consts.CERTIFICATE_FILE + " -inform der -out " + consts.CERTIFICATE_PEM_FILE;

            Process opensslProcess = Process.Start(new ProcessStartInfo(consts.OPENSSL_EXE, strCmdText)
            {
                WindowStyle = ProcessWindowStyle.Hidden
            });

            do
            {
            } while (!opensslProcess.HasExited);

            if (opensslProcess.ExitCode == 0)
            {
                status = true;
            }

            return status;
        }

        /// <summary>
        /// Builds an openssl pkcs12 -export command from the fixed PFX, PEM key and PEM certificate
        /// paths, protecting the output with the quoted password; true on exit code 0.
        /// </summary>
        private bool generatePFX(string password)
        {
            bool status = false;

            string strCmdText = "pkcs12 -export -in " + this.consts.CERTIFICATE_PFX_FILE + " -inkey " + this.consts.PRIVATE_PEM_FILE + " -certfile " +
                this.consts.CERTIFICATE_PEM_FILE + " -passout pass:" + this.quoteArgument(password);

            Process opensslProcess = Process.Start(new ProcessStartInfo(consts.OPENSSL_EXE, strCmdText)
            {
                WindowStyle = ProcessWindowStyle.Hidden
            });

            do
            {
            } while (!opensslProcess.HasExited);

            if (opensslProcess.ExitCode == 0)
            {
                status = true;
            }
            return status;
        }

        /// <summary>
        /// Reads the file at the fixed PFX path into arrCert; any exception, such as a missing
        /// file, makes it return false.
        /// </summary>
        private bool convertPFXFile2ByteArray()
        {
            bool status = false;

            try
            {
                using (FileStream fileStream = new FileStream(this.consts.CERTIFICATE_PFX_FILE, FileMode.Open, FileAccess.Read))
                {
                    this.arrCert = new byte[fileStream.Length];
                    fileStream.Read(this.arrCert, 0, this.arrCert.Length);
                    fileStream.Close();
                }
                status = true;
            }
            catch (System.Exception e)
            {
                status = false;
            }

            return status;
        }

        /// <summary>
        /// Runs openssl with genrsa and the fixed PEM and text paths; true only on exit code 0, and
        /// false as well when the process cannot be started.
        /// </summary>
        private bool generateKey()
        {
            bool boolReturn = default;
            string cmdText;
            Process opensslProcess;

            try
            {
                boolReturn = false;
                cmdText = "genrsa -out " + this.consts.PRIVATE_PEM_FILE + " " + this.consts.PRIVATE_TXT_FILE;
                opensslProcess = Process.Start(new ProcessStartInfo(this.consts.OPENSSL_EXE, cmdText)
                {
                    WindowStyle = ProcessWindowStyle.Hidden
                });

                // Blocks until openssl ends so that its exit code can be read.
                opensslProcess.WaitForExit();

                do
                {
                } while (!opensslProcess.HasExited);

                if (opensslProcess.ExitCode == 0)
                {
                    boolReturn = true;
                }
            }
            catch (System.Exception e)
            {
                boolReturn = false;
            }
            return boolReturn;
        }

        /// <summary>
        /// Parses the text key file into keyParam, imports it into a provider and writes its XML
        /// form, private parts included, to the fixed XML path. Failures are rethrown rather than
        /// reported as false.
        /// </summary>
        private bool generateXmlPrivateKey(CertificateInfo certificateInfo)
        {
            bool boolReturn = default;
            StreamWriter streamWriter;
            RSACryptoServiceProvider rsaCryptoServiceProvider = default;

            try
            {
                boolReturn = true;
                this.keyParam = new RSAParameters();
                rsaCryptoServiceProvider = new RSACryptoServiceProvider();

                streamWriter = new StreamWriter(consts.PRIVATE_XML_FILE);
                // certificateInfo may be null, in which case openPrivateKeyFile only updates
                // privateKeyLength.
                this.keyParam = this.openPrivateKeyFile(certificateInfo);
                rsaCryptoServiceProvider.ImportParameters(this.keyParam);
                string strXmlKeyParam = rsaCryptoServiceProvider.ToXmlString(true);
                streamWriter.Write(strXmlKeyParam);
                streamWriter.Close();
            }
            catch (System.Exception e)
            {
                boolReturn = false;
                throw e;
            }
            return boolReturn;
        }

        /// <summary>
        /// Writes the same twelve-line wrapped key file as generateBinaryPrivateKeySmall, but sizes
        /// the modulus and D halves from privateKeyLength and picks the large wrapping provider at
        /// 2048 bits. It also stores the certificate's raw data as Base64 in certificateInfo.Data,
        /// so certificateInfo and clientCert must both be set.
        /// </summary>
        private bool generateBinaryPrivateKey(CertificateInfo certificateInfo)
        {
            bool boolReturn = default;
            StreamWriter streamWriter;
            RSACryptoServiceProvider rsaCryptoServiceProvider = default;
            byte[] p, q, p1, q1;

            try
            {
                boolReturn = true;
                if (this.privateKeyLength == 2048)
                {
                    rsaCryptoServiceProvider = this.getRsaCryptoServiceLarge();
                }
                else
                {
                    rsaCryptoServiceProvider = this.getRsaCryptoServiceSmall();
                }
                RSAParameters rsaParameters = new RSAParameters();
                BinaryFormatter binaryFormatter = new BinaryFormatter();
                MemoryStream memoryStream = new MemoryStream();
                streamWriter = new StreamWriter(consts.PRIVATE_FKEY_FILE);
                // Half the key's byte length: 2048 bits gives four 128-byte buffers, 1024 gives
                // 64.
                p = new byte[this.calculePosition(this.privateKeyLength, 2)];
                p1 = new byte[this.calculePosition(this.privateKeyLength, 2)];
                q = new byte[this.calculePosition(this.privateKeyLength, 2)];
                q1 = new byte[this.calculePosition(this.privateKeyLength, 2)];
                rsaParameters = keyParam;
                byte[] noCert = System.Text.Encoding.ASCII.GetBytes(noCertificate);
                // Serialized with BinaryFormatter; readKeyFromFile reads it back through
                // DateTimeBinder, which accepts only DateTime.
                binaryFormatter.Serialize(memoryStream, dateOfExpire);
                byte[] dateExpire = memoryStream.ToArray();
                // Splits Modulus and D into front and back halves; with 2048 bits, p takes
                // Modulus[0..127] and p1 takes Modulus[128..255]. A single PKCS#1 v1.5 encryption
                // accepts at most the wrapping key's byte length minus 11, so a whole value of
                // that length could not go through one call.
                for (int i = 0; i < this.calculePosition(this.privateKeyLength, 2); i++)
                {
                    p[i] = rsaParameters.Modulus[i];
                    p1[i] = rsaParameters.Modulus[i + this.calculePosition(this.privateKeyLength, 2)];
                    q[i] = rsaParameters.D[i];
                    q1[i] = rsaParameters.D[i + this.calculePosition(this.privateKeyLength, 2)];
                }
                // false selects PKCS#1 v1.5 padding; readKeyFromFile must decrypt with the same
                // setting and a provider holding the matching private key.
                byte[] enc_p = rsaCryptoServiceProvider.Encrypt(p, false);
                byte[] enc_p1 = rsaCryptoServiceProvider.Encrypt(p1, false);
                byte[] enc_exp = rsaCryptoServiceProvider.Encrypt(rsaParameters.Exponent, false);
                byte[] enc_q = rsaCryptoServiceProvider.Encrypt(q, false);
                byte[] enc_q1 = rsaCryptoServiceProvider.Encrypt(q1, false);
                byte[] enc_p_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.P, false);
                byte[] enc_q_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.Q, false);
                byte[] enc_d_p_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.DP, false);
                byte[] enc_d_q_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.DQ, false);
                byte[] enc_i_q_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.InverseQ, false);
                byte[] enc_dateExpire = rsaCryptoServiceProvider.Encrypt(dateExpire, false);
                byte[] enc_noCert = rsaCryptoServiceProvider.Encrypt(noCert, false);
                string enc_b64_p = Convert.ToBase64String(enc_p, 0, enc_p.Length);
                string enc_b64_p1 = Convert.ToBase64String(enc_p1, 0, enc_p1.Length);
                string enc_b64_exp = Convert.ToBase64String(enc_exp, 0, enc_exp.Length);
                string enc_b64_q = Convert.ToBase64String(enc_q, 0, enc_q.Length);
                string enc_b64_q1 = Convert.ToBase64String(enc_q1, 0, enc_q1.Length);
                string enc_b64_p_ = Convert.ToBase64String(enc_p_, 0, enc_p_.Length);
                string enc_b64_q_ = Convert.ToBase64String(enc_q_, 0, enc_q_.Length);
                string enc_b64_d_p_ = Convert.ToBase64String(enc_d_p_, 0, enc_d_p_.Length);
                string enc_b64_d_q_ = Convert.ToBase64String(enc_d_q_, 0, enc_d_q_.Length);
                string enc_b64_i_q_ = Convert.ToBase64String(enc_i_q_, 0, enc_i_q_.Length);
                string enc_b64_dateExpire = Convert.ToBase64String(enc_dateExpire, 0, enc_dateExpire.Length);
                string enc_b64_noCert = Convert.ToBase64String(enc_noCert, 0, enc_noCert.Length);
                byte[] noCertData = clientCert.GetRawCertData();
                string enc_b64_noCert_ = Convert.ToBase64String(noCertData, 0, noCertData.Length);
                certificateInfo.Data = enc_b64_noCert_;

                // Line order is the file format: modulus halves, exponent, D halves, P, Q, DP, DQ,
                // InverseQ, date, noCertificate; readKeyFromFile reads in exactly this order.
                streamWriter.WriteLine(enc_b64_p);
                streamWriter.WriteLine(enc_b64_p1);
                streamWriter.WriteLine(enc_b64_exp);
                streamWriter.WriteLine(enc_b64_q);
                streamWriter.WriteLine(enc_b64_q1);
                streamWriter.WriteLine(enc_b64_p_);
                streamWriter.WriteLine(enc_b64_q_);
                streamWriter.WriteLine(enc_b64_d_p_);
                streamWriter.WriteLine(enc_b64_d_q_);
                streamWriter.WriteLine(enc_b64_i_q_);
                streamWriter.WriteLine(enc_b64_dateExpire);
                streamWriter.WriteLine(enc_b64_noCert);
                streamWriter.Close();
            }
            catch (System.Exception e)
            {
                throw e;
            }
            return boolReturn;
        }

        /// <summary>
        /// Writes the wrapped key file with fixed 64-byte halves, which equal calculePosition(1024,
        /// 2), and always uses the small wrapping provider. Any exception is reported as false,
        /// which ExtractAndEncryptPrivateKey turns into status 5.
        /// </summary>
        private bool generateBinaryPrivateKeySmall()
        {
            bool boolReturn = default;

            StreamWriter streamWriter;
            RSACryptoServiceProvider rsaCryptoServiceProvider = default;
            byte[] p, q, p1, q1;

            try
            {
                boolReturn = true;
                rsaCryptoServiceProvider = this.getRsaCryptoServiceSmall();
                RSAParameters rsaParameters = new RSAParameters();
                BinaryFormatter binaryFormatter = new BinaryFormatter();
                MemoryStream memoryStream = new MemoryStream();
                streamWriter = new StreamWriter(consts.PRIVATE_FKEY_FILE);
                p = new byte[64];
                p1 = new byte[64];
                q = new byte[64];
                q1 = new byte[64];
                rsaParameters = keyParam;
                byte[] noCert = System.Text.Encoding.ASCII.GetBytes(noCertificate);
                binaryFormatter.Serialize(memoryStream, dateOfExpire);
                byte[] dateExpire = memoryStream.ToArray();
                // p gets Modulus[0..63], p1 Modulus[64..127], q D[0..63] and q1 D[64..127].
                for (int i = 0; i < 64; i++)
                {
                    p[i] = rsaParameters.Modulus[i];
                    p1[i] = rsaParameters.Modulus[i + 64];
                    q[i] = rsaParameters.D[i];
                    q1[i] = rsaParameters.D[i + 64];
                }
                byte[] enc_p = rsaCryptoServiceProvider.Encrypt(p, false);
                byte[] enc_p1 = rsaCryptoServiceProvider.Encrypt(p1, false);
                byte[] enc_exp = rsaCryptoServiceProvider.Encrypt(rsaParameters.Exponent, false);
                byte[] enc_q = rsaCryptoServiceProvider.Encrypt(q, false);
                byte[] enc_q1 = rsaCryptoServiceProvider.Encrypt(q1, false);
                byte[] enc_p_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.P, false);
                byte[] enc_q_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.Q, false);
                byte[] enc_d_p_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.DP, false);
                byte[] enc_d_q_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.DQ, false);
                byte[] enc_i_q_ = rsaCryptoServiceProvider.Encrypt(rsaParameters.InverseQ, false);
                byte[] enc_dateExpire = rsaCryptoServiceProvider.Encrypt(dateExpire, false);
                byte[] enc_noCert = rsaCryptoServiceProvider.Encrypt(noCert, false);
                string enc_b64_p = Convert.ToBase64String(enc_p, 0, enc_p.Length);
                string enc_b64_p1 = Convert.ToBase64String(enc_p1, 0, enc_p1.Length);
                string enc_b64_exp = Convert.ToBase64String(enc_exp, 0, enc_exp.Length);
                string enc_b64_q = Convert.ToBase64String(enc_q, 0, enc_q.Length);
                string enc_b64_q1 = Convert.ToBase64String(enc_q1, 0, enc_q1.Length);
                string enc_b64_p_ = Convert.ToBase64String(enc_p_, 0, enc_p_.Length);
                string enc_b64_q_ = Convert.ToBase64String(enc_q_, 0, enc_q_.Length);
                string enc_b64_d_p_ = Convert.ToBase64String(enc_d_p_, 0, enc_d_p_.Length);
                string enc_b64_d_q_ = Convert.ToBase64String(enc_d_q_, 0, enc_d_q_.Length);
                string enc_b64_i_q_ = Convert.ToBase64String(enc_i_q_, 0, enc_i_q_.Length);
                string enc_b64_dateExpire = Convert.ToBase64String(enc_dateExpire, 0, enc_dateExpire.Length);
                string enc_b64_noCert = Convert.ToBase64String(enc_noCert, 0, enc_noCert.Length);

                // Same order as generateBinaryPrivateKey, which readKeyFromFile depends on.
                streamWriter.WriteLine(enc_b64_p);
                streamWriter.WriteLine(enc_b64_p1);
                streamWriter.WriteLine(enc_b64_exp);
                streamWriter.WriteLine(enc_b64_q);
                streamWriter.WriteLine(enc_b64_q1);
                streamWriter.WriteLine(enc_b64_p_);
                streamWriter.WriteLine(enc_b64_q_);
                streamWriter.WriteLine(enc_b64_d_p_);
                streamWriter.WriteLine(enc_b64_d_q_);
                streamWriter.WriteLine(enc_b64_i_q_);
                streamWriter.WriteLine(enc_b64_dateExpire);
                streamWriter.WriteLine(enc_b64_noCert);
                streamWriter.Close();
            }
            catch (System.Exception e)
            {
                boolReturn = false;
            }

            return boolReturn;
        }

        /// <summary>
        /// Parses openssl's text dump of an RSA key from the fixed text path. It reads the key size
        /// from the first line, then walks labeled sections in a fixed order. For each section it
        /// joins the trimmed lines and converts the colon-separated hex bytes with extractHex. If a
        /// label is missing, ReadLine returns null and the next Trim throws.
        /// </summary>
        private RSAParameters openPrivateKeyFile(CertificateInfo certificateInfo)
        {
            RSAParameters rsaParameters = new RSAParameters();
            string fileLine;
            string keyModulus;

            using (StreamReader keyReader = File.OpenText(this.consts.PRIVATE_TXT_FILE))
            {
                keyModulus = keyReader.ReadLine();
            }

            // Takes the four characters at index 14 of the first line as the key size in bits,
            // such as 1024, so the size must appear as exactly four digits at that position.
            keyModulus = keyModulus.Substring(14, 4);
            this.privateKeyLength = int.Parse(keyModulus);

            if (certificateInfo != null)
            {
                // Reported back to the caller's certificateInfo when one is supplied.
                certificateInfo.PrivateKeyLength = this.privateKeyLength;
            }

            // A second reader starts again at the top of the file; the three reads leave fileLine
            // on the first line of modulus hex.
            TextReader tr = new StreamReader(this.consts.PRIVATE_TXT_FILE);
            fileLine = tr.ReadLine();
            fileLine = tr.ReadLine();
            fileLine = tr.ReadLine();

            StringBuilder stringBuilder = new StringBuilder();

            // Each section ends at the line equal to the next label, so labels must match exactly,
            // with no indentation or trailing text.
            while (fileLine != "Exponent:")
            {
                stringBuilder.Append(fileLine.Trim());
                fileLine = tr.ReadLine();
            }

            // Whole-key length, e.g. 128 bytes for 1024 bits; extractHex keeps the last 128 hex
            // bytes, dropping a leading 00 byte if one is present.
            rsaParameters.Modulus = this.extractHex(stringBuilder.ToString(), this.calculePosition(this.privateKeyLength, 1));

            // The Exponent field is filled from this fixed line, not from the file.
            fileLine = "Exponent: 65537 (0x10001)";
            stringBuilder = new StringBuilder(fileLine);
            rsaParameters.Exponent = this.extractHex(stringBuilder.ToString(), 3);

            // Skips the line after the Exponent: label and starts collecting D at the line after
            // that.
            fileLine = tr.ReadLine();
            fileLine = tr.ReadLine();

            stringBuilder = new StringBuilder();

            while (fileLine != "prime1:")
            {
                stringBuilder.Append(fileLine.Trim());
                fileLine = tr.ReadLine();
            }

            rsaParameters.D = this.extractHex(stringBuilder.ToString(), this.calculePosition(this.privateKeyLength, 1));
            // Each following section starts at the line right after the previous label.
            fileLine = tr.ReadLine();
            stringBuilder = new StringBuilder();
            while (fileLine != "prime2:")
            {
                stringBuilder.Append(fileLine.Trim());
                fileLine = tr.ReadLine();
            }

            // Primes and CRT values use half the key length, e.g. 64 bytes for 1024 bits.
            rsaParameters.P = this.extractHex(stringBuilder.ToString(), this.calculePosition(this.privateKeyLength, 2));

            fileLine = tr.ReadLine();
            stringBuilder = new StringBuilder();
            while (fileLine != "exponent1:")
            {
                stringBuilder.Append(fileLine.Trim());
                fileLine = tr.ReadLine();
            }

            rsaParameters.Q = this.extractHex(stringBuilder.ToString(), this.calculePosition(this.privateKeyLength, 2));
            fileLine = tr.ReadLine();
            stringBuilder = new StringBuilder();
            while (fileLine != "exponent2:")
            {
                stringBuilder.Append(fileLine.Trim());
                fileLine = tr.ReadLine();
            }

            rsaParameters.DP = this.extractHex(stringBuilder.ToString(), this.calculePosition(this.privateKeyLength, 2));
            fileLine = tr.ReadLine();
            stringBuilder = new StringBuilder();
            while (fileLine != "coefficient:")
            {
                stringBuilder.Append(fileLine.Trim());
                fileLine = tr.ReadLine();
            }

            rsaParameters.DQ = this.extractHex(stringBuilder.ToString(), this.calculePosition(this.privateKeyLength, 2));
            fileLine = tr.ReadLine();
            stringBuilder = new StringBuilder();
            // The final section, InverseQ, ends at a line reading %.
            while (fileLine != "%")
            {
                stringBuilder.Append(fileLine.Trim());
                fileLine = tr.ReadLine();
            }

            rsaParameters.InverseQ = this.extractHex(stringBuilder.ToString(), this.calculePosition(this.privateKeyLength, 2));
            tr.Close();
            return rsaParameters;
        }

        /// <summary>
        /// Maps key bits to byte counts: position 1 gives the whole length (bits / 8) and position
        /// 2 gives half (bits / 16); any other position gives 0. Example: 1024 gives 128 and 64,
        /// and 2048 gives 256 and 128.
        /// </summary>
        private int calculePosition(int keyLength, int position)
        {
            int returnValue = 0;
            switch (position)
            {
                case 1:
                    returnValue = keyLength / 8;
                    break;
                case 2:
                    returnValue = keyLength / 16;
                    break;
            }
            return returnValue;
        }

        // Convert HEX string to bytes
        private byte[] extractHex(string hexString, int length)
        {
            byte[] bytes = null;
            bytes = new byte[length];
            string[] s = hexString.Split(':');
            // Keeps the last length tokens: "00:c3:1f" with length 2 gives {0xc3, 0x1f}. With
            // fewer tokens than length, start is 0 and the tail stays zero, so "ab" with length 2
            // gives {0xab, 0x00}. A non-hex token makes Convert.ToByte throw.
            int start = s.Length - length;
            start = start < 0 ? 0 : start;
            for (int i = 0; i < length; i++)
            {
                if ((i + start) < s.Length)
                {
                    bytes[i] = Convert.ToByte(s[i + start], 16);
                }
            }
            return bytes;
        }

        /// <summary>
        /// Reverses the writers: reads twelve Base64 lines, decrypts each with the wrapping
        /// provider chosen from privateKeyLength, rejoins the modulus and D halves and deserializes
        /// the date. The instance's privateKeyLength must equal the size the file was written with,
        /// since it decides both the provider and the split point. A file with fewer than twelve
        /// lines passes null to FromBase64String, which throws.
        /// </summary>
        private PrivateKeyConfigurationEntity readKeyFromFile(string privateKeyConfigFilePath)
        {
            BinaryFormatter binaryFormatter = new BinaryFormatter();
            RSAParameters rsaParameters = new RSAParameters();
            PrivateKeyConfigurationEntity privateKeyConfigurationEntity = new PrivateKeyConfigurationEntity();
            RSACryptoServiceProvider rsaCryptoServiceProvider;

            binaryFormatter = new BinaryFormatter();
            // Limiting binding to DateTime makes a date line holding any other serialized type
            // throw SerializationException instead of producing an object.
            binaryFormatter.Binder = new DateTimeBinder();
            StreamReader sr = new StreamReader(privateKeyConfigFilePath);

            if (this.privateKeyLength == 2048)
            {
                rsaCryptoServiceProvider = this.getRsaCryptoServiceLarge();
            }
            else
            {
                rsaCryptoServiceProvider = this.getRsaCryptoServiceSmall();
            }

            byte[] p = new byte[this.calculePosition(this.privateKeyLength, 2)];
            byte[] p1 = new byte[this.calculePosition(this.privateKeyLength, 2)];
            byte[] q = new byte[this.calculePosition(this.privateKeyLength, 2)];
            byte[] q1 = new byte[this.calculePosition(this.privateKeyLength, 2)];
            byte[] dec_p;
            byte[] dec_p1;
            byte[] dec_q;
            byte[] dec_q1;

            string enc_b64_p = sr.ReadLine();
            string enc_b64_p1 = sr.ReadLine();
            string enc_b64_exponent = sr.ReadLine();
            string enc_b64_q = sr.ReadLine();
            string enc_b64_q1 = sr.ReadLine();
            string enc_b64_p_ = sr.ReadLine();
            string enc_b64_q_ = sr.ReadLine();
            string enc_b64_d_p_ = sr.ReadLine();
            string enc_b64_d_q_ = sr.ReadLine();
            string enc_b64_i_q_ = sr.ReadLine();
            string enc_b64_date = sr.ReadLine();
            string enc_b64_noCert = sr.ReadLine();
            sr.Close();

            byte[] enc_p = Convert.FromBase64String(enc_b64_p);
            byte[] enc_p1 = Convert.FromBase64String(enc_b64_p1);
            byte[] enc_exp = Convert.FromBase64String(enc_b64_exponent);
            byte[] enc_q = Convert.FromBase64String(enc_b64_q);
            byte[] enc_q1 = Convert.FromBase64String(enc_b64_q1);
            byte[] enc_p_ = Convert.FromBase64String(enc_b64_p_);
            byte[] enc_q_ = Convert.FromBase64String(enc_b64_q_);
            byte[] enc_d_p_ = Convert.FromBase64String(enc_b64_d_p_);
            byte[] enc_d_q_ = Convert.FromBase64String(enc_b64_d_q_);
            byte[] enc_i_q_ = Convert.FromBase64String(enc_b64_i_q_);
            byte[] enc_date = Convert.FromBase64String(enc_b64_date);
            byte[] enc_noCert = Convert.FromBase64String(enc_b64_noCert);


            dec_p = rsaCryptoServiceProvider.Decrypt(enc_p, false);
            dec_p1 = rsaCryptoServiceProvider.Decrypt(enc_p1, false);
            rsaParameters.Exponent = rsaCryptoServiceProvider.Decrypt(enc_exp, false);
            dec_q = rsaCryptoServiceProvider.Decrypt(enc_q, false);
            dec_q1 = rsaCryptoServiceProvider.Decrypt(enc_q1, false);
            rsaParameters.P = rsaCryptoServiceProvider.Decrypt(enc_p_, false);
            rsaParameters.Q = rsaCryptoServiceProvider.Decrypt(enc_q_, false);
            rsaParameters.DP = rsaCryptoServiceProvider.Decrypt(enc_d_p_, false);
            rsaParameters.DQ = rsaCryptoServiceProvider.Decrypt(enc_d_q_, false);
            rsaParameters.InverseQ = rsaCryptoServiceProvider.Decrypt(enc_i_q_, false);
            byte[] dec_date = rsaCryptoServiceProvider.Decrypt(enc_date, false);
            byte[] dec_noCert = rsaCryptoServiceProvider.Decrypt(enc_noCert, false);
            // For 1024 bits, Modulus and D get 128 bytes each, filled from the first 64 bytes of
            // each decrypted half.
            rsaParameters.Modulus = new byte[this.calculePosition(this.privateKeyLength, 1)];
            rsaParameters.D = new byte[this.calculePosition(this.privateKeyLength, 1)];
            for (int i = 0; i < this.calculePosition(this.privateKeyLength, 2); i++)
            {
                rsaParameters.Modulus[i] = dec_p[i];
                rsaParameters.Modulus[i + this.calculePosition(this.privateKeyLength, 2)] = dec_p1[i];
                rsaParameters.D[i] = dec_q[i];
                rsaParameters.D[i + this.calculePosition(this.privateKeyLength, 2)] = dec_q1[i];
            }

            MemoryStream ms = new MemoryStream(dec_date);
            privateKeyConfigurationEntity.DateOfExpire = (DateTime)binaryFormatter.Deserialize(ms);
            privateKeyConfigurationEntity.RsaParam = rsaParameters;
            // Trim strips surrounding whitespace from the stored string.
            privateKeyConfigurationEntity.NoCertificate = System.Text.Encoding.ASCII.GetString(dec_noCert).Trim();
            return privateKeyConfigurationEntity;
        }

        /// <summary>
        /// Used only for the date line: BindToType returns DateTime when the serialized type name
        /// is System.DateTime and throws for every other type.
        /// </summary>
        private sealed class DateTimeBinder : SerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                if (typeName == typeof(DateTime).FullName)
                {
                    return typeof(DateTime);
                }
                throw new SerializationException("Unexpected type in private key file.");
            }
        }

        /// <summary>
        /// Deletes each temporary file that exists. Errors are swallowed so cleanup does not
        /// replace the outcome of ExtractAndEncryptPrivateKey, but the first failure skips the
        /// deletes after it.
        /// </summary>
        private void deleteTemporaryFile()
        {
            try
            {
                if (File.Exists(this.consts.PRIVATE_KEY_FILE))
                {
                    File.Delete(this.consts.PRIVATE_KEY_FILE);
                }
                if (File.Exists(this.consts.PRIVATE_PEM_FILE))
                {
                    File.Delete(this.consts.PRIVATE_PEM_FILE);
                }
                if (File.Exists(this.consts.PRIVATE_TXT_FILE))
                {
                    File.Delete(this.consts.PRIVATE_TXT_FILE);
                }
                if (File.Exists(this.consts.CERTIFICATE_FILE))
                {
                    File.Delete(this.consts.CERTIFICATE_FILE);
                }
                if (File.Exists(this.consts.CERTIFICATE_PEM_FILE))
                {
                    File.Delete(this.consts.CERTIFICATE_PEM_FILE);
                }
                if (File.Exists(this.consts.CERTIFICATE_PFX_FILE))
                {
                    File.Delete(this.consts.CERTIFICATE_PFX_FILE);
                }
            }
            catch
            { }
        }

        /// <summary>
        /// Checks that the parsed private key belongs to clientCert by signing a fixed ASCII phrase
        /// with it and verifying the signature with the certificate's public key, both with MD5;
        /// false means they differ.
        /// </summary>
        private bool CheckKeyMatch()
        {

            bool returnValue = false;

            RSACryptoServiceProvider rsa = null;
            RSACryptoServiceProvider pub = null;
            rsa = new RSACryptoServiceProvider();
            try
            {
                // Any failure here, including a null clientCert or a public key that is not an
                // RSACryptoServiceProvider, surfaces as a mismatch exception rather than false.
                pub = (RSACryptoServiceProvider)clientCert.PublicKey.Key;
            }
            catch (Exception)
            {
                throw new Exception("Private key file and certificate file does not match.");
            }
            byte[] plainBytes = Encoding.ASCII.GetBytes("testing sign/verify");
            // Parses the text key file again, so this must run before deleteTemporaryFile.
            RSAParameters rsaparameters = this.openPrivateKeyFile(null);
            rsa.ImportParameters(rsaparameters);
            byte[] signedData = rsa.SignData(plainBytes, new MD5CryptoServiceProvider());
            returnValue = pub.VerifyData(plainBytes, new MD5CryptoServiceProvider(), signedData);
            return returnValue;
        }

        /// <summary>
        /// Retrieves the public key from an X.509 certificate.
        /// </summary>
        /// <param name="x509">An X509 certificate object.</param>
        /// <returns>An RSACryptoServiceProvider Object.</returns>
        public RSACryptoServiceProvider GetPublicKeyFromX509Certificate(X509Certificate x509)
        {
            IntPtr pKeyInfo = IntPtr.Zero;
            IntPtr pCert = IntPtr.Zero;
            const uint X509_ASN_ENCODING = 0x00000001;
            const uint PKCS_7_ASN_ENCODING = 0x00010000;
            const uint PROV_RSA_FULL = 1;
            const uint PUBLICKEYBLOB = 6;
            RSACryptoServiceProvider rsaCryptoServiceProvider = null;
            uint phCryptProv = 0;
            byte[] modulus;
            byte[] exponent;
            RSAParameters rsaParameters = new RSAParameters();

            // Creates a native certificate context from the raw encoded certificate bytes; a zero
            // handle is reported with the last Win32 error.
            pCert = new IntPtr((long)Crypt32.CertCreateCertificateContext
                (X509_ASN_ENCODING | PKCS_7_ASN_ENCODING,
                x509.GetRawCertData(),
                x509.GetRawCertData().Length));
            if (pCert == IntPtr.Zero)
            {
                throw new Exception(string.Format("CertCreateCertificateContext returned {0}.",
                    Marshal.GetLastWin32Error()));
            }

            // Acquires a default PROV_RSA_FULL context and retries with the new-keyset,
            // machine-keyset and combined flags; it throws only when all four attempts fail.
            if (!Crypt32.CryptAcquireContextW(ref phCryptProv, null, null, PROV_RSA_FULL, 0))
            {
                if (!Crypt32.CryptAcquireContextW(ref phCryptProv, null, null,
                    PROV_RSA_FULL, 8/* CRYPT_NEWKEYSET */) &&
                    !Crypt32.CryptAcquireContextW(ref phCryptProv, null, null,
                    PROV_RSA_FULL, 32/* CRYPT_MACHINE_KEYSET */) &&
                    !Crypt32.CryptAcquireContextW(ref phCryptProv, null, null,
                    PROV_RSA_FULL, 40/* CRYPT_NEWKEYSET | CRYPT_MACHINE_KEYSET */))
                {
                    throw new Exception(string.Format("CryptAcquireContext failed with error: {0}.",
                    new Win32Exception(Marshal.GetLastWin32Error()).Message));
                }
            }

            // Reads the pointer stored at byte 12 of the certificate context and adds 56 to it,
            // then passes that address to CryptImportPublicKeyInfo as the public key info.
            IntPtr pCertInfo = new IntPtr(Marshal.ReadInt32(pCert, 12));
            IntPtr pPublicKeyInfo = new IntPtr(pCertInfo.ToInt32() + 56);
            uint hKey = 0;
            if (!Crypt32.CryptImportPublicKeyInfo(phCryptProv, X509_ASN_ENCODING | PKCS_7_ASN_ENCODING, pPublicKeyInfo, ref hKey))
            {
                string err = "CryptAcquireContext returned the error: ";
                int aux_error = Marshal.GetLastWin32Error();
                throw new Exception(err + aux_error.ToString());
            }

            // CryptExportKey is called twice: first with a zero buffer so it writes the needed
            // size into cbKeyInfo, then with a buffer of that size.
            uint cbKeyInfo = 0;
            if (!Crypt32.CryptExportKey(hKey, 0, PUBLICKEYBLOB, 0, 0, ref cbKeyInfo))
            {
                string err = "CryptAcquireContext returned the error: ";
                int aux_error = Marshal.GetLastWin32Error();
                throw new Exception(err + aux_error.ToString());
            }

            // Allocate memory for the returned structure.
            pKeyInfo = Marshal.AllocHGlobal((int)cbKeyInfo);
            if (!Crypt32.CryptExportKey(hKey, 0, PUBLICKEYBLOB, 0, (uint)pKeyInfo.ToInt32(), ref cbKeyInfo))
            {
                string err = "CryptAcquireContext returned the error: ";
                int aux_error = Marshal.GetLastWin32Error();
                throw new Exception(err + aux_error.ToString());
            }

            // The PUBLICKEYBLOB holds the public exponent at byte 16 and the modulus at byte 20,
            // both little-endian, so each is reversed into the big-endian order RSAParameters
            // uses. Example: 65537 is stored as 01 00 01 00 and becomes 00 01 00 01.
            exponent = new byte[4];
            System.Runtime.InteropServices.Marshal.Copy(new IntPtr(pKeyInfo.ToInt32() + 16), exponent, 0, 4);
            Array.Reverse(exponent);

            // The bit length at byte 12 sets the modulus size: 2048 bits gives 256 bytes.
            int bitLength = Marshal.ReadInt32(pKeyInfo, 12);
            modulus = new byte[bitLength / 8];
            Marshal.Copy(new IntPtr(pKeyInfo.ToInt32() + 20), modulus, 0, bitLength / 8);
            Array.Reverse(modulus);
            rsaParameters.Exponent = exponent;
            rsaParameters.Modulus = modulus;

            rsaCryptoServiceProvider = new RSACryptoServiceProvider();
            rsaCryptoServiceProvider.ImportParameters(rsaParameters);

            // Releases the certificate context, the provider context and the export buffer before
            // returning the managed provider.
            if (pCert != IntPtr.Zero)
            {
                Crypt32.CertFreeCertificateContext(pCert.ToInt32());
            }

            if (phCryptProv != 0)
            {
                Crypt32.CryptReleaseContext(phCryptProv, 0);
            }

            if (pKeyInfo != IntPtr.Zero)
            {
                Marshal.FreeHGlobal(pKeyInfo);
            }

            return rsaCryptoServiceProvider;
        }

        /// <summary>
        /// Loads a certificate file and returns its raw encoded bytes as one Base64 string.
        /// </summary>
        public string GetBase64Certificate(string CertificateFileName)
        {
            byte[] _cert = (new X509Certificate2(CertificateFileName)).GetRawCertData();
            return Convert.ToBase64String(_cert, 0, _cert.Length);
        }

        /// <summary>
        /// Loads the certificate into clientCert, sets dateOfExpire from dateOfExpiry or else the
        /// certificate's NotAfter, and appends 20 serial-number characters to noCertificate. Any
        /// exception gives false, with the fields set as far as the steps had got.
        /// </summary>
        private bool ExtractPublicKeyFromX509Certificate(string certFile, DateTime? dateOfExpiry)
        {
            bool status;
            try
            {
                status = true;
                clientCert = new X509Certificate2(certFile);
                if (dateOfExpiry.HasValue)
                {
                    dateOfExpire = dateOfExpiry.Value;
                }
                else
                {
                    dateOfExpire = clientCert.NotAfter;
                }
                // Appends the characters at odd indices 1, 3, ..., 39 of SerialNumber, one per
                // step, so a serial starting 3A5C contributes A then C. A serial shorter than 40
                // characters makes Substring throw after part of it has been appended.
                for (int i = 0; i < 40; i += 2)
                {
                    noCertificate += clientCert.SerialNumber.Substring(i + 1, 1);
                }
            }
            catch (System.Exception e)
            {
                status = false;
            }
            return status;
        }
    }
}
