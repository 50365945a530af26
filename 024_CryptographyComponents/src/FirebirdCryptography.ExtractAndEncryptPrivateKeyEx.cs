using System;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using Cryptography.Entities;
using Cryptography.Enums;
using Org.BouncyCastle.Asn1;
using Org.BouncyCastle.Asn1.Pkcs;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;

namespace Cryptography.Components
{
    public partial class FirebirdCryptography
    {
        // The keys that encrypt the pieces of the CSD private key in the key file: the small one
        // for 1024-bit CSD keys, the large one for 2048-bit keys.
        private const string SMALL_KEY = "<RSAKeyValue><Modulus>uiRw7Xvcu9f/tc38Fyhu8gVn/dUKrVXZfZDCnijKALumqJ4fKoPivEIVHnjIm9HW4r/jv8+q/JUf+28Jkrmmn4kLypJKU9E6ypc+atqpHXhb5BmQ1fkwdO4Wa2y1l+qVw/xUu5JgZcoBlyZ0UIQgdlVC9Q/vDwEUuu9m9b2dEes=</Modulus><Exponent>AQAB</Exponent><P>6W0HdmDw5gYlFmcb1xhMvh/hABLgAr/hL89p5TjrvP5ZQtanj/6MQnoPzRRbrspRhwO8nVtBnz1JWc2Y5NK+Fw==</P><Q>zCTNy8Kzo7a+WnPM3RL2nV7UGOKRMyTOZxJl9mQ+MRsSOa7CF0utYolopNEVthp+biLpUhRNOEIo9MIMPGFjTQ==</Q><DP>FvLEGAxBwqt5+/DZGNVnvg1ORn6UjVCl59hhVcq5ylPLHLoTsSFaUrLDWOsWdGGpkDd61JGDKw+QZYbD8EMTsw==</DP><DQ>pStt+tu4ftBfqU2iRoiOUnukPdIqyuePvGNtbfJjQ1X05AjabwDC80PcD+Y/m8xJ2RCUGN3mMIuPGaFbRwtAzQ==</DQ><InverseQ>Wj5I3frAzrliJWCxK0kPULMK4TF1eTfvXOy56qflD1JgwFupW9fw1kfl559+LbPXRfz2GcMBDwLhArd8SXoVfA==</InverseQ><D>DDrsuI3U2Pq+MGHSWGstrvUv+fuPcggb/CYQw3eGnjm2H4oUHiUANsJYxOHGvIYzCj71ZdrtLx9VNJ39EQjlq6UDdFzJzeZynUdmbly9FCGlXrs5eotiZRrvt/D2m/Nk8COlqYo6sLfVgor2gC57KtlRwtktx2v0BQucWg2Mz5E=</D></RSAKeyValue>";

        private const string LARGE_KEY = "<RSAKeyValue><Modulus>irvNt5pAbTCUjfsOCQIfx5pQ7JEhRASl+kx4cnCf94WRWx5sGNEOQaznsIQazK0ovk+jZKqtAGgOzF8acKkeHUT7yfK3u/L8XXWBCNbd5qJzH0WsaeX9KGoroECXGA+jeTEuBb2jO+PP1Pd0DEN1aEUW+DhOp7bMlIRTnoQbu5YKAQI2d46/mLhm0POMnZmv636WOnUuLzuVZVAo45+8gcglYZbD0NdZQNz3iaCA+8v/9SJtz5amrreMdTln1Mt9+7uUKTfiiUvflhU9j2n3ZZmzmQNogtMMMyYLL65yN6Qv4X/krxPpymquvkLthejnw6ssVG07foAIf2jmvv6/VQ==</Modulus><Exponent>AQAB</Exponent><P>8aD6zHY/P7N4j7efamQ4fC6+eDgf1ZR4SJUcTE2/K4j7HmhpuXOqHn3nXoJ1gl1/hLYHwV8sMwApZl+KE+jsCUUuzNoLhwH0T7pfYRbSDmzxRac8qG3T4Zd9M0xo8MVb2NkPvCRNmt4hOMCKXA5h1WWu43Lce6CyCc4RjKrf/8E=</P><Q>kvwmX5YAOXIBePPqYt2362asFhdyKAs37WTf6aaZysVfWo0DM1+uL9wIJppLQqQCBC9dHeMBuUFY8oOCi1piJIw9+iM/kVacTzEv3bWoBCdbU+uQ6HfPhueGI4RN4pPz6S4x/aCyRwLKRKtpH8tpgD3lapSz6Nm/xLZMs/CX5JU=</Q><DP>nUtlWMq1W9uSZURs446Act7fIVWv65KuRtnCxS1rgIS4rM/d21sfaKAfiRe2NXp2M8dn/wrctAqr6LfTJCjh1xsRX0uma2nrSCeURZjcf4WN/wDibOaqItZCK63XNr3Tj7OmGZ0sY9+sksxMhabbK1b5ZZl1TImMvPNH22G1VkE=</DP><DQ>koZy6o7qIloYRa9CVNSaaDyuCEfPMUQduLX60T2Xyp//cpFoQ2p6hpNePL1LkV9V8z4UIZsPONKADSI0nR64/54emqFQ2V3x7LAn+2j/2UQysvH+PwBRDTb4baeSzPCZEjdO9nufvVJ2uQX3gg6RWZpafWlIADQyC7N/u1F42hE=</DQ><InverseQ>2PTa7rEu7hey/n+kc/J+x7lN70GCnxZPmK93Nl7QiRIjS3pD0YjtMoJJeCfEnFufSALnX+M3c6XI5qRrDvnDSgpdHtuh35BueM2A1GaWmK0uklnMU+vVdojIfA3gTkEqTDArbY0ho6Up4ivtydHxr8UBlmJNIhNDA5sVqPxfGtQ=</InverseQ><D>Pm9il3xt/jXcxUD1AgzYrIXAYZa299t3rvt3QVl6RHTyA6XfVBPRbLEZ3BC31uEe8vb4O7esAADUmBk81vLlQJrpDeuT0Jv8Azt8hLPeTYtScAJ1I3uDwQp287ndxdBT65i8c4zyx2MxB1EOAu7hCbn+Klt82nGkBDrBPxeJO5QNq/N9MuoMdJTe3cuHeQLoMQT2wzjXg+JfYPf43sJlNIPpEwyJWrAwAdleo6zU9kFI7+aJHw7Ax6EnwmMxKHjS+RdZsqjwHZpH8fY3vxcjTSZ7zcuxa2YjMFBmCE88SiaJAaz0tz+oh+bcFYT3TVRJjPN9u+2vPn4AjgAu4NIyAQ==</D></RSAKeyValue>";

        /// <summary>
        /// Reads the CSD certificate and its password-protected private key (PKCS#8, as SAT
        /// hands them out), checks that they belong together, writes the private key encrypted
        /// to the key file (ResultKeyFile) and returns the certificate's data with the PFX.
        /// State tells why it failed.
        /// </summary>
        public CertificateInfo ExtractAndEncryptPrivateKeyEx(string privateKeyFilePath, string privateKeyPassword, string certificateFilePath, DateTime? dateOfExpiry)
        {
            CertificateInfo certificateInfo = new CertificateInfo();
            try
            {
                this.initializeVariables();
                this.clientCert = null;

                if (!File.Exists(privateKeyFilePath) || !File.Exists(certificateFilePath))
                {
                    certificateInfo.State = CertificateInfoState.FileNotFound;
                    return certificateInfo;
                }

                if (!this.ExtractPublicKeyFromX509Certificate(certificateFilePath, dateOfExpiry))
                {
                    certificateInfo.State = this.clientCert == null ? CertificateInfoState.InvalidFile : CertificateInfoState.CantGetSerialFromFile;
                    return certificateInfo;
                }

                byte[] keyData;
                try
                {
                    keyData = File.ReadAllBytes(privateKeyFilePath);
                }
                catch (Exception)
                {
                    certificateInfo.State = CertificateInfoState.CantReadFileContent;
                    return certificateInfo;
                }

                EncryptedPrivateKeyInfo encryptedPrivateKeyInfo;
                try
                {
                    encryptedPrivateKeyInfo = EncryptedPrivateKeyInfo.GetInstance(Asn1Object.FromByteArray(keyData));
                }
                catch (Exception)
                {
                    certificateInfo.State = CertificateInfoState.InvalidPrivateKeyFile;
                    return certificateInfo;
                }

                RsaPrivateCrtKeyParameters privateKey;
                try
                {
                    privateKey = PrivateKeyFactory.DecryptKey((privateKeyPassword ?? string.Empty).ToCharArray(), encryptedPrivateKeyInfo) as RsaPrivateCrtKeyParameters;
                }
                catch (Exception)
                {
                    certificateInfo.State = CertificateInfoState.InvalidPrivateKeyPassword;
                    return certificateInfo;
                }
                if (privateKey == null)
                {
                    certificateInfo.State = CertificateInfoState.CantExtractPrivateKey;
                    return certificateInfo;
                }

                this.keyParam = DotNetUtilities.ToRSAParameters(privateKey);
                this.privateKeyLength = privateKey.Modulus.BitLength;
                certificateInfo.PrivateKeyLength = this.privateKeyLength;

                RsaKeyParameters publicKey = DotNetUtilities.GetRsaPublicKey((RSA)this.clientCert.PublicKey.Key);
                if (!publicKey.Modulus.Equals(privateKey.Modulus) || !publicKey.Exponent.Equals(privateKey.PublicExponent))
                {
                    certificateInfo.State = CertificateInfoState.InvalidPrivateKeyFile;
                    return certificateInfo;
                }

                try
                {
                    this.arrCert = this.generatePfx(privateKey, privateKeyPassword);
                    this.generateBinaryPrivateKey(certificateInfo);
                }
                catch (Exception)
                {
                    certificateInfo.State = CertificateInfoState.CantExtractPrivateKey;
                    return certificateInfo;
                }

                certificateInfo.SerialNumber = this.getCertificateNumber();
                certificateInfo.ValidFrom = this.clientCert.NotBefore;
                certificateInfo.ValidTo = this.clientCert.NotAfter;
                certificateInfo.Active = true;
                certificateInfo.ResultKeyFile = this.consts.PRIVATE_FKEY_FILE;
                certificateInfo.PfxFile = this.arrCert;
                certificateInfo.State = CertificateInfoState.Successful;
            }
            finally
            {
                this.deleteTemporaryFile();
            }
            return certificateInfo;
        }

        // The certificate number as SAT prints it: the serial number holds its digits as ASCII,
        // so every second hex digit is taken.
        private string getCertificateNumber()
        {
            string serialNumber = this.clientCert.SerialNumber;
            string number = string.Empty;
            for (int i = 0; i < serialNumber.Length - 1; i += 2)
            {
                number += serialNumber.Substring(i + 1, 1);
            }
            return number;
        }

        private byte[] generatePfx(RsaPrivateCrtKeyParameters privateKey, string password)
        {
            Org.BouncyCastle.X509.X509Certificate certificate = DotNetUtilities.FromX509Certificate(this.clientCert);
            Pkcs12Store store = new Pkcs12StoreBuilder().Build();
            X509CertificateEntry certificateEntry = new X509CertificateEntry(certificate);
            store.SetKeyEntry(this.clientCert.SerialNumber, new AsymmetricKeyEntry(privateKey), new X509CertificateEntry[] { certificateEntry });
            using (MemoryStream memoryStream = new MemoryStream())
            {
                store.Save(memoryStream, (password ?? string.Empty).ToCharArray(), new SecureRandom());
                return memoryStream.ToArray();
            }
        }

        private RSACryptoServiceProvider getRsaCryptoServiceSmall()
        {
            RSACryptoServiceProvider rsaCryptoServiceProvider = new RSACryptoServiceProvider();
            rsaCryptoServiceProvider.FromXmlString(SMALL_KEY);
            return rsaCryptoServiceProvider;
        }

        private RSACryptoServiceProvider getRsaCryptoServiceLarge()
        {
            RSACryptoServiceProvider rsaCryptoServiceProvider = new RSACryptoServiceProvider();
            rsaCryptoServiceProvider.FromXmlString(LARGE_KEY);
            return rsaCryptoServiceProvider;
        }
    }
}
