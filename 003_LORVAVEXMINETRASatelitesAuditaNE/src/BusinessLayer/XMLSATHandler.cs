/*
 * Downloads files over HTTP with a session cookie sent as the Cookie header, and reads that cookie
 * from the WinINet cookie store. masiveDownload fetches a list of URLs one at a time into named
 * files, and downloadXML fetches one URL into uuid.xml. ParallelDownload fetches the URL in the
 * XML column of each row of a table in parallel, naming each file after the row's UUID column. The
 * static getCookie returns the cookie string that these methods expect.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class XMLSATHandler
    {
        #region Componentes para descargar
        /// <summary>
        /// WinINet flag that makes InternetGetCookieEx include cookies marked HttpOnly.
        /// </summary>
        const int INTERNET_COOKIE_HTTPONLY = 0x2000;

        [DllImport(@"wininet.dll", SetLastError = true, CharSet = CharSet.Auto)]
        public static extern bool InternetGetCookieEx(
            string url,
            string cookieName,
            StringBuilder cookieData,
            ref int size,
            Int32 dwFlags,
            IntPtr lpReserved);

        [DllImport(@"wininet.dll", SetLastError = true, CharSet = CharSet.Auto)]
        public static extern bool InternetSetCookie(
            string lpszUrlName,
            string lpszCookieName,
            string lpszCookieData);

        #endregion

        public bool DescargaMasiva()
        {

            return true;
        }

        public bool masiveDownload(string cookie, List<string> urls, List<string> names, string path)
        {

            try
            {
                // urls and names are matched by index, so the counts must be equal; the check runs
                // before any folder is created or file downloaded.
                if (urls.Count != names.Count)
                {
                    throw new Exception("La cantidad de enlaces no noincide con la cantidad de elementos procesados");
                }

                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }

                // Downloads run one after another, each with a fresh WebClient and a 200 ms pause
                // after it. The first failure stops the loop, and files already written stay on
                // disk.
                for (int i = 0; i < urls.Count; i++)
                {
                    using (WebClient client = new WebClient())
                    {
                        client.Headers.Add(HttpRequestHeader.Cookie, cookie);
                        client.DownloadFile(urls[i], Path.Combine(path, names[i]));
                    }
                    Thread.Sleep(200);
                }
            }
            catch (Exception ex)
            {

                // Every error, including the count mismatch, is rethrown as a plain Exception with
                // the method name prefixed to its message.
                throw new Exception(string.Format("XMLSATHandler.masiveDownload: {0}", ex.Message));
            }
            return true;
        }

        public bool downloadXML(string uuid, string path, string url, string cookie)
        {
            try
            {
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }
                using (WebClient client = new WebClient())
                {
                    client.Headers.Add(HttpRequestHeader.Cookie, cookie);
                    // The file is named from the uuid, so uuid abc gives abc.xml in path; an
                    // existing file of that name is overwritten.
                    client.DownloadFile(url, Path.Combine(path, uuid + ".xml"));
                }
            }
            catch (WebException e)
            {
                // Any WebException, whatever its cause, reaches the caller as a TimeoutException
                // with the same message; other errors are wrapped with the method name.
                throw new TimeoutException(e.Message);
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("XMLSATHandler.downloadXML: {0}", ex.Message));
            }
            return true;
        }

        public bool ParallelDownload(DataTable dt, string path, string cookie)
        {
            string exMssg;
            try
            {
                // A null or empty path is rejected before any download starts.
                if (string.IsNullOrEmpty(path))
                {
                    throw new Exception("Ruta de descarga no especificada");
                }
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }

                // Rows run concurrently. dt must have XML (the URL) and UUID columns, and rows
                // with an empty XML value are skipped. Each iteration uses its own WebClient with
                // the shared cookie.
                Parallel.For(0, dt.Rows.Count, (index, loopState) =>
                {
                    if (!string.IsNullOrEmpty(dt.Rows[index]["XML"].ToString()))
                    {
                        using (WebClient client = new WebClient())
                        {
                            client.Headers.Add(HttpRequestHeader.Cookie, cookie);
                            try
                            {
                                client.DownloadFile(dt.Rows[index]["XML"].ToString(), Path.Combine(path, dt.Rows[index]["UUID"].ToString() + ".xml"));
                            }
                            catch (WebException e)
                            {
                                Console.WriteLine("WebException: " + e.Message);
                                // Stop keeps new iterations from starting, while iterations
                                // already running finish. The thrown exception replaces the
                                // network message with a fixed one.
                                loopState.Stop();
                                throw new Exception("La descarga se detuvo por problemas con el Internet");
                            }
                        }
                    }
                });

            }
            catch (TimeoutException) { }
            catch (WebException) { }
            catch (AggregateException ae)
            {
                // Parallel.For delivers exceptions from the loop body wrapped in an
                // AggregateException, so download failures arrive here. Only the first inner
                // exception's message is passed on, prefixed with the method name.
                exMssg = string.Format("XMLSATHandler.ParallelDownload: {0}", ae.Flatten().InnerExceptions[0].Message);
                throw new Exception(exMssg);
            }
            catch (Exception ex)
            {
                exMssg = string.Format("XMLSATHandler.ParallelDownload: {0}", ex.Message);
                throw new Exception(exMssg);
            }
            return true;
        }

        public static string getCookie(string url)
        {
            // Capacity of 8192 * 16 = 131072 characters. The same value is passed by reference as
            // the buffer size, and WinINet updates it.
            int datasize = 8192 * 16;

            StringBuilder cookieData = new StringBuilder(datasize);
            // Returns null when the call fails or when no cookie is held for the url.
            if (InternetGetCookieEx(url, null, cookieData, ref datasize, INTERNET_COOKIE_HTTPONLY, IntPtr.Zero) && cookieData.Length > 0)
            {
                return cookieData.ToString();
            }

            return null;
        }
    }
}
